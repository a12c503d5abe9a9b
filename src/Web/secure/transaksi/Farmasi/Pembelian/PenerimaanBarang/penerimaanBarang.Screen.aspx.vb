' Runs one goods-receipt document screen, made of a header and its stored detail lines. Toolbar
' clicks go through mdlToolbar_commandBarClick: Approve, Save and Delete first ask IsPosting and
' refuse once the receipt is approved, New resets the form, and Next and Previous move through
' records with _Open. _Open loads a header through PenerimaanHD.SelectOne, fills the form from it,
' and locks editing when the receipt is posted. When a lookup of the current record finds nothing,
' _Open falls back to blank defaults. The receipt number in txtNoPenerimaan is the shared key:
' _Open, hitungTotal, the detail check and _deleteNoPenerimaan all read it after earlier steps
' have set it.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.Common.TextFixedFormat
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules
Imports Telerik.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic

Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang


    Partial Public Class penerimaanBarang
        Inherits PageBase


        ''' <summary>
        ''' Passed to AllowEdit in _InitOtorisasiUser, so this code decides whether the add-row and
        ''' copy-order buttons start enabled.
        ''' </summary>
        Dim MODULE_ID As String = "83001"
        ''' <summary>
        ''' Set to True only in the Approve branch, just before it is passed as the first argument
        ''' of _save.
        ''' </summary>
        Dim _post As Boolean
        ''' <summary>
        ''' Filled by ReadQueryString from the "ID" query-string value, which may be Nothing or
        ''' blank.
        ''' </summary>
        Dim _noBukti As String

        ''' <summary>
        ''' WithEvents fields for form controls. The handlers and code below reach these inputs by
        ''' these names.
        ''' </summary>
        Protected WithEvents Penerimaan_AddNewRow_txtCounterTerima As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents Penerimaan_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents txtNoPenerimaan As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTglTerima As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents txtNoKirim As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents ddlPenerima As Global.System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlJenisPembayaran As Global.System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtGudang As Global.System.Web.UI.WebControls.TextBox


        ''' <summary>
        ''' Approve, Delete and Save share one guard: if IsPosting returns True, a message is shown
        ''' and nothing is written. Approve calls _save with True as its first argument, Save with
        ''' False, and both always pass False for the other two arguments.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick

            Select Case e

                Case CSSToolbarItem.tidApprove

                    'cek apakah transaksi ini sudah di approve?
                    Dim val As Boolean = IsPosting()

                    If val = True Then

                        ' After a refused approve or delete, TutupSementara is called. A refused
                        ' save reloads the current record instead.
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                        TutupSementara()
                    Else
                        _post = True
                        _save(_post, False, False)
                    End If

                Case CSSToolbarItem.tidDelete

                    'cek apakah transaksi ini sudah di approve?
                    Dim val As Boolean = IsPosting()

                    If val = True Then

                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        TutupSementara()
                    Else
                        ' Reached only for receipts that IsPosting reports as not approved.
                        _deleteNoPenerimaan()

                    End If

                Case CSSToolbarItem.tidNew

                    'clean data in addnewrow
                    CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)

                    ' The add-row panel is hidden first, so the blank form from prepareScreen
                    ' opens without an item entry in progress.
                    prepareScreen()

                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)

                    clearAddNewRow()
                    ' The add-row inputs are cleared before moving, so a half-typed item never
                    ' shows against the next record. If no next record exists, _Open returns early
                    ' and the form keeps its current contents.
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)

                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)

                    clearAddNewRow()
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)

                Case CSSToolbarItem.tidSave

                    'cek apakah transaksi ini sudah di approve?
                    Dim val As Boolean = IsPosting()
                    If val = True Then

                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        ' Reloading the current record replaces any unsaved edits with the stored,
                        ' approved values.
                        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Else

                        ' Plain save: both posting and the other two flags are False.
                        _save(False, False, False)

                    End If

            End Select

        End Sub

        Private Function ReadQueryString() As Boolean
            _noBukti = Request.QueryString("ID")

            ' Trim turns Nothing into an empty string, so a missing ID gives False, and so does
            ' one made only of spaces.
            Return Len(Trim(_noBukti)) > 0
        End Function


        ''' <summary>
        ''' Resets the form for a new receipt. Header fields are blanked, the date becomes today,
        ''' and the warehouse comes from the "gdterima" setting. All amounts are set to "0.00", the
        ''' dropdowns are refilled, the add-row inputs are cleared and the grid is refreshed.
        ''' Editing controls are enabled again because a posted receipt viewed earlier may have
        ''' disabled them.
        ''' </summary>
        Private Sub prepareScreen()
            'Inputan No surat Jalan 
            ' -------------
            txtNoPenerimaan.Text = String.Empty

            'Inputan Tgl Penerimaan
            '---------------------
            txtTglTerima.Text = Format(Now, "dd-MM-yyyy")
            cal2.selectedDate = Date.Now

            'Inputan No DO from supplier
            '-------------------
            txtNoKirim.Text = String.Empty

            'Inputan FakturPajak
            '------------------------
            txtNoFPajak.Text = String.Empty

            'Inputan tgl FakturPajak
            '----------------------
            txtTglFPajak.Text = String.Empty

            'Inputan NotaRetur
            '-------------------
            chkNotaRetur.Checked = False

            'Inputan Gudang
            '---------------------
            txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdterima", HisConfiguration.AppId)
            ' Called only after txtGudang holds the warehouse code from the setting.
            _OpenGudang()

            'store to listitem dropdownlist dengan storeID=gdterima
            ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtGudang.Text), False)
            ' The same "gdterima" value picks the warehouse and the preselected location. A
            ' location whose value matches that code is therefore selected if the list has one.
            CommonFunction.SelectListItem(ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("gdterima", HisConfiguration.AppId))

            'Inputan Posting
            '-------------------
            chkPosting.Checked = False

            'Inputan PPn
            ' -------------
            chkPPn.Checked = False

            'Inputan Supplier
            '------------------
            lblInformasiSupplier.Text = "Informasi supplier : undefined"
            txtKodeSupplier.Text = String.Empty
            lblNamaSupplier.Text = String.Empty
            lblAlamat.Text = String.Empty
            lblKota.Text = String.Empty
            lblTelepon.Text = String.Empty
            lblFax.Text = String.Empty
            lblKodePos.Text = String.Empty
            lblContact.Text = String.Empty

            'Inputan total pemenerimaan
            '----------------------------
            lblTotal.Text = "0.00"
            txtHdDiskonPc.Text = "0.00"
            txtHdDiskonRp.Text = "0.00"
            txtMaterai.Text = "0.00"

            lblPPn.Text = "0.00"
            txtPPn.Text = "0.00"
            lblTotalAkhir.Text = "0.00"

            txtOngkos.Text = "0.00"
            txtDP.Text = "0.00"


            'init textbox with empty value
            initField()

            'clear data in grid pembayaranAddNewRow
            '----------------------------------------
            clearAddNewRow()

            'update GridPenerimaan
            UpdateViewGridPenerimaan()


            'set toolbar
            setToolbarVisibleButton()
            ' _Open hides grid columns 0 and 1 for posted receipts, so this shows them again after
            ' a posted receipt was on screen.
            gridPenerimaan.Columns(0).Visible = True
            gridPenerimaan.Columns(1).Visible = True
            btnSalinPesanan.Enabled = True

            CommonFunction.ShowPanel(pnlposting, False)
            'add
            ddlMataUang.SelectedItem.Selected = False
            ' The currency list is un-selected first. This needs ddlMataUang to have items, which
            ' initField has just filled from "MATAUANG". The exchange rate then restarts at 1.00.
            ddlMataUang.Enabled = True
            txtKurs.Text = "1.00"
        End Sub

        ''' <summary>
        ''' Does the same reset as prepareScreen with three differences: txtKodeSupplier and
        ''' lblNamaSupplier keep their values, and the currency selection and exchange rate are left
        ''' untouched. A chosen supplier therefore survives the reset.
        ''' </summary>
        Private Sub prepareScreen2()
            'Inputan No surat Jalan 
            ' -------------
            txtNoPenerimaan.Text = String.Empty

            'Inputan Tgl Penerimaan
            '---------------------
            txtTglTerima.Text = Format(Now, "dd-MM-yyyy")
            cal2.selectedDate = Date.Now

            'Inputan No DO from supplier
            '-------------------
            txtNoKirim.Text = String.Empty

            'Inputan FakturPajak
            '------------------------
            txtNoFPajak.Text = String.Empty

            'Inputan tgl FakturPajak
            '----------------------
            txtTglFPajak.Text = String.Empty

            'Inputan NotaRetur
            '-------------------
            chkNotaRetur.Checked = False

            'Inputan Gudang
            '---------------------
            txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdterima", HisConfiguration.AppId)
            _OpenGudang()

            'store to listitem dropdownlist dengan storeID=gdterima
            ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtGudang.Text), False)
            CommonFunction.SelectListItem(ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("gdterima", HisConfiguration.AppId))

            'Inputan Posting
            '-------------------
            chkPosting.Checked = False

            'Inputan PPn
            ' -------------
            chkPPn.Checked = False

            'Inputan Supplier
            '------------------
            lblInformasiSupplier.Text = "Informasi supplier : undefined"
            ' Only the supplier detail labels are cleared here. The supplier code and name stay.
            lblAlamat.Text = String.Empty
            lblKota.Text = String.Empty
            lblTelepon.Text = String.Empty
            lblFax.Text = String.Empty
            lblKodePos.Text = String.Empty
            lblContact.Text = String.Empty

            'Inputan total pemenerimaan
            '----------------------------
            lblTotal.Text = "0.00"
            txtHdDiskonPc.Text = "0.00"
            txtHdDiskonRp.Text = "0.00"
            txtMaterai.Text = "0.00"

            lblPPn.Text = "0.00"
            txtPPn.Text = "0.00"
            lblTotalAkhir.Text = "0.00"

            txtOngkos.Text = "0.00"
            txtDP.Text = "0.00"

            'init textbox with empty value
            initField()

            'clear data in grid pembayaranAddNewRow
            '----------------------------------------
            clearAddNewRow()

            'update GridPenerimaan
            UpdateViewGridPenerimaan()

            'set toolbar
            setToolbarVisibleButton()
            gridPenerimaan.Columns(0).Visible = True
            gridPenerimaan.Columns(1).Visible = True
            btnSalinPesanan.Enabled = True

            CommonFunction.ShowPanel(pnlposting, False)
        End Sub

        ''' <summary>
        ''' Resets every item-entry input to blank, or to 0.00 for amounts and 1.00 for factors and
        ''' exchange rate, and empties the unit list. The add-row button's state is taken from
        ''' chkPosting, so callers must set chkPosting before calling this. prepareScreen and the
        ''' not-found branch of _Open both do.
        ''' </summary>
        Private Sub clearAddNewRow()
            'addnewrow  gridPOAddNewRow
            '--------------------------
            Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty

            'Inputan Counter
            '----------------
            Penerimaan_AddNewRow_txtCounterTerima.Text = String.Empty
            Penerimaan_AddNewRow_txtCounter.Text = String.Empty

            'Inputan Kode Item  txtKodeItem, txtNamaItem, Kuantitas, Satuan, Harga, DiskonPc1, DiskonRp1, DiskonPc2, DiskonRp2
            '------------------
            Penerimaan_AddNewRow_txtKodeItem.Text = String.Empty
            ' The item code, price, rate and bonus inputs are re-enabled, so every new entry
            ' starts editable.
            Penerimaan_AddNewRow_txtKodeItem.Enabled = True
            Penerimaan_AddNewRow_lblNamaItem.Text = String.Empty

            'Inputan Kuantitas
            '-----------------
            Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
            Penerimaan_AddNewRow_txtKuantitasPsn.Text = "0.00"

            'clear error/sukses tambah item
            lblError.Text = String.Empty

            'bersihkan ddlsatuan
            Penerimaan_AddNewRow_ddlSatuan.Items.Clear()

            'Inputan Faktor
            '-----------------
            Penerimaan_AddNewRow_txtFaktor.Text = "1.00"
            ' The receive and order factors both restart at 1.00, so a fresh entry scales
            ' quantities one to one until a unit sets them.
            Penerimaan_AddNewRow_txtFaktorPsn.Text = "1.00"

            'Inputan Harga
            '---------------------
            Penerimaan_AddNewRow_txtharga.Enabled = True
            Penerimaan_AddNewRow_txtharga.Text = "0.00"
            Penerimaan_AddNewRow_txtKurs.Enabled = True
            Penerimaan_AddNewRow_txtKurs.Text = "1.00"

            'Inputan DiskonRp1, DiskonPc1, DiskonRp2, DiskonPc2
            '-----------------
            Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
            Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
            Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
            Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"

            'Inputan Jumlah
            '----------------
            Penerimaan_AddNewRow_txtJumlah.Text = "0.00"

            'Inputan Bonus
            '-------------------
            Penerimaan_AddNewRow_chkBonus.Enabled = True
            Penerimaan_AddNewRow_chkBonus.Checked = False

            'inputan Faktur FakturBeli
            '--------------------------------
            Penerimaan_AddNewRow_txtNoBatch.Text = String.Empty
            Penerimaan_AddNewRow_txtExpired.Text = String.Empty

            'Inputan Acc
            '-----------------
            Penerimaan_AddNewRow_txtAcc.Checked = False
            ' A posted receipt accepts no new lines, so the add button follows the posting
            ' checkbox.
            If chkPosting.Checked = True Then
                Penerimaan_btnAddNewRow.Enabled = False
            Else
                Penerimaan_btnAddNewRow.Enabled = True
            End If

        End Sub

        ''' <summary>
        ''' Refills the recipient, payment-type and currency dropdowns from standard-data groups
        ''' "PESANID", "JNBAYAR" and "MATAUANG". Callers run this before selecting stored values,
        ''' because refilling a list after a selection would lose it.
        ''' </summary>
        Private Sub initField()

            'set ke ddl penerima
            CommonFunction.SetDropDownLisToStdData(ddlPenerima, "PESANID", False)


            'set ke ddl jenis pembayaran
            CommonFunction.SetDropDownLisToStdData(ddlJenisPembayaran, "JNBAYAR", False)

            'set ke mata uang
            CommonFunction.SetDropDownLisToStdData(ddlMataUang, "MATAUANG", False)
            ' Syncs the tax-invoice panel with whichever payment type is selected after the
            ' refill.
            PilihPembayaran()

        End Sub


        ''' <summary>
        ''' Sums quantity × price and the two rupiah discounts over the stored lines of the current
        ''' receipt. Example: two lines of 10 × 1,000 and 5 × 2,000, with discounts of 100 and 50,
        ''' give 20,000 and 150, and lblTotal shows their difference, 19,850.00, as the grid's line
        ''' subtotals add up. lblTotal is set only when at least one line exists.
        ''' </summary>
        Private Sub hitungTotal()
            Dim intTemp As Integer
            Dim dblKuantitas As Double, dblHarga As Double, dblDiskonRp As Double, dblDiskonRp2 As Double
            Dim total As Double = 0
            Dim sumdiskon As Double = 0
            Dim tblTemp As DataTable
            Dim jumlah, totalDiskonPc, totalDiskonRp, diskontotal, discountRpHead As Double
            Dim PenerimaanDTSet As New penerimaanDT

            total = 0
            sumdiskon = 0
            totalDiskonRp = 0
            totalDiskonPc = 0
            discountRpHead = 0
            diskontotal = 0
            jumlah = 0

            ' The lines are read back from storage by receipt number, so an add-row entry that has
            ' not been stored is not counted.
            PenerimaanDTSet.Noterima = Trim(txtNoPenerimaan.Text)
            tblTemp = PenerimaanDTSet.SelectByNoTerima(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Dim dr As DataRow() = tblTemp.Select()

            If dr.Length > 0 Then
                dblKuantitas = 0
                dblHarga = 0
                dblDiskonRp = 0
                dblDiskonRp2 = 0
                lblTotal.Text = String.Empty
                ' A 1-based counter indexes the 0-based row array through intTemp - 1. With no
                ' rows the loop never runs and lblTotal keeps its previous text.
                For intTemp = 1 To dr.Length
                    dblKuantitas = dr(intTemp - 1)("qtyterima")
                    dblHarga = dr(intTemp - 1)("harga")
                    dblDiskonRp = dr(intTemp - 1)("diskonrp")
                    dblDiskonRp2 = dr(intTemp - 1)("diskonrp2")

                    total = total + dblKuantitas * dblHarga
                    sumdiskon = sumdiskon + dblDiskonRp + dblDiskonRp2
                Next
                ' Only the stored rupiah discounts are subtracted. The percentage fields enter the
                ' total only through the diskonrp values already saved per line.
                lblTotal.Text = Format(total - sumdiskon, "#,##0.00")
            End If

            ' The detail set is released once the total is written, and hitungTotal keeps no
            ' reference to it.
            PenerimaanDTSet.Dispose()
            PenerimaanDTSet = Nothing

        End Sub


        ''' <summary>
        ''' Works out the line amounts from the add-row inputs, with the second percentage discount
        ''' cascading on the first. Example: price 1,000, quantity 10, 10% then 5% gives a gross of
        ''' 10,000, DiskonRp 1,000, DiskonRp2 (10,000 - 1,000) × 5% = 450, and Jumlah 8,550.00.
        ''' </summary>
        Private Sub hitungDiskon()
            Dim dblDiskonPc, dblDiskonPc2, dblDiskonRp, dblDiskoRp2, dblHarga, dblKuantitas, jumlah As Double
            dblDiskonPc = 0.0
            dblDiskonPc2 = 0.0
            dblDiskonRp = 0.0
            dblDiskoRp2 = 0
            dblHarga = 0
            dblKuantitas = 0
            jumlah = 0

            ' Text boxes are converted to Double implicitly using the current culture. Blank or
            ' non-numeric text throws an InvalidCastException, which is why clearAddNewRow seeds
            ' them with "0.00".
            dblHarga = Penerimaan_AddNewRow_txtharga.Text
            dblKuantitas = Penerimaan_AddNewRow_txtKuantitas.Text
            dblDiskonPc = Penerimaan_AddNewRow_txtDiskonPc.Text
            dblDiskonPc2 = Penerimaan_AddNewRow_txtDiskonPc2.Text

            dblDiskonRp = dblHarga * dblKuantitas * dblDiskonPc / 100
            ' The second discount is taken from the amount left after the first, not from the
            ' gross, so 10% + 5% removes 14.5% rather than 15%.
            dblDiskoRp2 = ((dblHarga * dblKuantitas) - (dblHarga * dblKuantitas * dblDiskonPc / 100)) * dblDiskonPc2 / 100
            jumlah = (dblHarga * dblKuantitas) - dblDiskonRp - dblDiskoRp2

            ' The computed rupiah discounts overwrite whatever was typed in the Rp fields, so
            ' percentages drive the result.
            Penerimaan_AddNewRow_txtDiskonRp.Text = Format(dblDiskonRp, "#,##0.00")
            Penerimaan_AddNewRow_txtDiskonRp2.Text = Format(dblDiskoRp2, "#,##0.00")
            Penerimaan_AddNewRow_txtJumlah.Text = Format(jumlah, "#,##0.00")


        End Sub

        Private Sub cekStatusLokasi()

        End Sub

        ''' <summary>
        ''' A payment value of "01" hides the tax-invoice panel and "02" shows it. Any other value
        ''' leaves the panel as it was. A list with no selected item would fail on
        ''' SelectedItem.Value.
        ''' </summary>
        Private Sub PilihPembayaran()
            Dim Pembayaran As String
            Pembayaran = ddlJenisPembayaran.SelectedItem.Value

            If Pembayaran = "01" Then                               'jika kredit
                CommonFunction.ShowPanel(pnlFPajak, False)

            ElseIf Pembayaran = "02" Then                           'jika tunai
                CommonFunction.ShowPanel(pnlFPajak, True)

            End If
        End Sub

        Private Sub _InitOtorisasiUser()

            ' Both buttons use the same permission check. The posting state in _Open and
            ' prepareScreen can later override these values.
            Penerimaan_btnAddNewRow.Enabled = AllowEdit(MODULE_ID)
            btnSalinPesanan.Enabled = AllowEdit(MODULE_ID)

        End Sub

        ''' <summary>
        ''' Loads a header through SelectOne with the given record status. Max, when not blank,
        ''' replaces txtNoPenerimaan as the lookup key. On a hit, the header properties are copied
        ''' into the form, and the posting flag and stored detail lines decide what stays editable.
        ''' On a miss, Next and Previous change nothing, while CurrentRecord resets the form to
        ''' defaults.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")


            Dim PenerimaanHDSet As New PenerimaanHD
            Dim PenerimaanDTSet As penerimaanDT


            ' Max is trimmed, but the text-box value is passed untrimmed.
            If Len(Trim(Max)) = 0 Then
                PenerimaanHDSet.Noterima = txtNoPenerimaan.Text
            Else
                PenerimaanHDSet.Noterima = Trim(Max)
            End If


            ' After a match, the header object's properties hold the loaded row, and the form is
            ' filled from them below.
            If PenerimaanHDSet.SelectOne(recStatus).Rows.Count > 0 Then

                'init all field
                initField()

                ' The loaded number replaces the key. After Next or Previous, the grid refresh and
                ' the detail check below therefore use the new receipt.
                txtNoPenerimaan.Text = PenerimaanHDSet.Noterima.Value
                txtTglTerima.Text = Format(PenerimaanHDSet.Tgterima.Value.Date, "dd-MM-yyyy")
                ' cal2 receives the due date (TgJtTempo), not the receipt date, which goes only to
                ' txtTglTerima.
                cal2.selectedDate = PenerimaanHDSet.TgJtTempo.Value

                txtNoKirim.Text = PenerimaanHDSet.Nokirim.Value.Trim

                'tanggal faktur
                calTglFaktur.selectedDate = PenerimaanHDSet.TglFaktur.Date

                '---------------------------------------------------------------------------
                CommonFunction.SelectListItem(ddlJenisPembayaran, Trim(PenerimaanHDSet.JnBayar.Value))
                ' Runs after the stored payment type is selected, so the tax panel matches the
                ' loaded record.
                PilihPembayaran()
                '---------------------------------------------------------------------------
                txtNoFPajak.Text = PenerimaanHDSet.NoFPajak.Value.Trim
                txtTglFPajak.Text = PenerimaanHDSet.TglFPajak.Value.Trim
                chkNotaRetur.Checked = PenerimaanHDSet.NotaRetur.Value

                txtGudang.Text = PenerimaanHDSet.Kdgudang.Value.Trim

                'Informasi Penerima
                CommonFunction.SelectListItem(ddlPenerima, Trim(PenerimaanHDSet.Penerima.Value))

                ' The warehouse handler is called directly with Nothing arguments, before the
                ' stored location is selected on the next line.
                txtGudang_TextChanged(Nothing, Nothing)
                CommonFunction.SelectListItem(ddlLokasi, PenerimaanHDSet.Kdlokasi.Value.Trim)

                'Informasi Supplier
                txtKodeSupplier.Text = PenerimaanHDSet.Kdsupplier.Value.Trim
                ' The supplier details are looked up by the code just placed in txtKodeSupplier.
                _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                'Diskon Akhir Penerimaan
                txtHdDiskonPc.Text = Format(PenerimaanHDSet.Diskonpc.Value, "#,##0.00")
                txtHdDiskonRp.Text = Format(PenerimaanHDSet.Diskonrp.Value, "#,##0.00")
                txtOngkos.Text = Format(PenerimaanHDSet.ongkos.Value, "#,##0.00")
                txtDP.Text = Format(PenerimaanHDSet.uangmuka.Value, "#,##0.00")

                ' Materai , PPn, Total Akhir 
                txtMaterai.Text = Format(PenerimaanHDSet.Meterai.Value, "#,##0.00")

                chkPPn.Checked = PenerimaanHDSet.Ppn.Value
                Dim fppn As Double
                fppn = PenerimaanHDSet.Fppn.Value
                ' Fppn is shown through ToString, not the "#,##0.00" format used for the other
                ' amounts, so 10 appears as "10".
                lblPPn.Text = fppn.ToString

                chkPosting.Checked = PenerimaanHDSet.Posting.Value

                CommonFunction.SelectListItem(ddlMataUang, PenerimaanHDSet.MataUang.Value.Trim)
                txtKurs.Text = Format(PenerimaanHDSet.Kurs.Value, "#,##0.00")

                ' A posted receipt hides the edit columns, the add button, the copy button, and
                ' the Approve, Save and Delete buttons. An unposted one restores them, with
                ' setToolbarVisibleButton resetting the toolbar.
                If chkPosting.Checked = True Then

                    Penerimaan_btnAddNewRow.Enabled = False
                    gridPenerimaan.Columns(0).Visible = False
                    gridPenerimaan.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlposting, True)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                    btnSalinPesanan.Enabled = False
                Else
                    Penerimaan_btnAddNewRow.Enabled = True
                    gridPenerimaan.Columns(0).Visible = True
                    gridPenerimaan.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlposting, False)
                    setToolbarVisibleButton()
                    btnSalinPesanan.Enabled = True
                End If

                ' The currency can only change while no detail lines are stored for this receipt
                ' number. Once one exists, ddlMataUang is disabled.
                Dim PBDTSet As New penerimaanDT
                PBDTSet.Noterima = txtNoPenerimaan.Text.Trim
                If PBDTSet.SelectByNoTerima(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ddlMataUang.Enabled = False
                Else
                    ddlMataUang.Enabled = True
                End If
                PBDTSet.Dispose()
                PBDTSet = Nothing

            Else


                ' Next or Previous that finds nothing leaves the screen unchanged and skips the
                ' DataBind and grid refresh below.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    PenerimaanHDSet.Dispose()
                    Exit Sub
                End If

                ' CurrentRecord with no match resets like prepareScreen. Here the warehouse comes
                ' from "gdfm" and the location from "lkfm", not from "gdterima".
                txtTglTerima.Text = Format(Now, "dd-MM-yyyy")

                'Inputan No surat Jalan 
                ' -------------
                txtNoPenerimaan.Text = String.Empty

                'Inputan Tgl Penerimaan
                '---------------------
                txtTglTerima.Text = Format(Now, "dd-MM-yyyy")
                cal2.selectedDate = Date.Now

                'Inputan No DO from supplier
                '-------------------
                txtNoKirim.Text = String.Empty

                'Inputan FakturPajak
                '------------------------
                txtNoFPajak.Text = String.Empty

                'Inputan tgl FakturPajak
                '----------------------
                txtTglFPajak.Text = String.Empty

                'Inputan NotaRetur
                '-------------------
                chkNotaRetur.Checked = False

                ' The recipient list is emptied here and refilled by the initField call further
                ' down.
                ddlPenerima.Items.Clear()


                'Inputan Gudang
                '---------------------
                'kembalikan ke setting gudang Farmasi
                txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdfm", HisConfiguration.AppId)
                ' Called only after txtGudang holds the "gdfm" warehouse code.
                _OpenGudang()

                ddlLokasi.Items.Clear()
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtGudang.Text), False)
                CommonFunction.SelectListItem(ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("lkfm", HisConfiguration.AppId))

                'Inputan Posting
                '-------------------

                chkPosting.Checked = False

                'Inputan PPn
                ' -------------
                chkPPn.Checked = False

                'Inputan Supplier
                '------------------
                lblInformasiSupplier.Text = "Informasi supplier : undefined"
                txtKodeSupplier.Text = String.Empty
                lblNamaSupplier.Text = String.Empty
                lblAlamat.Text = String.Empty
                lblKota.Text = String.Empty
                lblTelepon.Text = String.Empty
                lblFax.Text = String.Empty
                lblKodePos.Text = String.Empty
                lblContact.Text = String.Empty

                'Inputan Nilai Diskon Nota & Pajak Transaksi
                '---------------------------------------------
                txtHdDiskonPc.Text = "0.00"
                txtHdDiskonRp.Text = "0.00"
                txtOngkos.Text = "0.00"
                txtDP.Text = "0.00"
                txtMaterai.Text = "0.00"
                lblPPn.Text = "0.00"
                txtPPn.Text = "0.00"
                lblTotalAkhir.Text = "0.00"

                'init textbox with empty value
                initField()

                'clear data in grid pembayaranAddNewRow
                '----------------------------------------
                clearAddNewRow()

                'update GridPenerimaan
                UpdateViewGridPenerimaan()

                'set toolbar
                setToolbarVisibleButton()
                gridPenerimaan.Columns(0).Visible = True
                gridPenerimaan.Columns(1).Visible = True
                btnSalinPesanan.Enabled = True

                CommonFunction.ShowPanel(pnlposting, False)
                'add
                ddlMataUang.SelectedItem.Selected = False
                ' Unlike prepareScreen, ddlMataUang.Enabled is not set here, so it keeps its
                ' earlier state.
                txtKurs.Text = "1.00"

            End If

            PenerimaanHDSet.Dispose()
            PenerimaanHDSet = Nothing

            ' The page-wide DataBind runs first and the grid refresh second, so the grid's content
            ' is set last on both branches that reach this point.
            Me.Page.DataBind()
            UpdateViewGridPenerimaan()

        End Sub

        ''' <summary>
        ''' Deletes the detail lines first, then the header. prepareScreen runs only when the header
        ''' Delete returns True. The detail deletion happens before, and regardless of, the header
        ''' result.
        ''' </summary>
        Private Sub _deleteNoPenerimaan()

            ' A blank receipt number means nothing is deleted and the form is left as it is.
            If Len(txtNoPenerimaan.Text.Trim) = 0 Then
                Exit Sub
            End If

            'hapus detail pemenerimaan trx pembelian kecil
            _deleteAllPenerimaan()

            'Hapus Terima Barang Header
            Dim PenerimaanHDSet As New PenerimaanHD

            PenerimaanHDSet.Noterima = Trim(txtNoPenerimaan.Text)

            If PenerimaanHDSet.Delete Then
                prepareScreen()
            End If

            PenerimaanHDSet.Dispose()
            PenerimaanHDSet = Nothing
        End Sub


    End Class
End Namespace
