' Saves a goods-receipt header and its detail lines from the page's form controls, and keeps the
' detail grid and on-screen totals in step with the database. _save builds a PenerimaanHD from the
' controls, inserts or updates it depending on whether the receipt number already exists,
' optionally posts it, and then reloads the page through _Open. AddNewPenerimaan always runs _save
' first, so the header exists and has a number before a detail line is written under it. After a
' successful detail write it refreshes the grid and totals through UpdateViewGridPenerimaan. The
' methods share state through the page controls, above all txtNoPenerimaan, and through
' Session("DictatedDV").
#Region "Imports"

Imports System.Data.SqlClient
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.ExceptionHandler
Imports DRAVANIX.SystemFramework
Imports eWorld.UI
Imports Telerik.Web.UI
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
    Partial Class penerimaanBarang
        Inherits PageBase

#Region " Methods "

        ''' <summary>
        ''' The three optional flags are stored on the header as Posting, Validasi and Bayar; with
        ''' fposting True the receipt is also posted after the header is written.
        ''' </summary>
        Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal opvalidasi As Boolean = False, Optional ByVal opbayar As Boolean = False)

            ' A page that fails validation writes nothing, and neither posting nor the reload
            ' through _Open happens.
            Me.Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If

            ' The location status check runs only when the "stlokasi" setting for this application
            ' equals "1". It receives the warehouse, the selected location and a fixed status
            ' code.
            If (DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", DRAVANIX.Common.HisConfiguration.AppId) = "1") Then
                Dim kdStatusLokasi = "1001"

                CommonFunction.cekStatusLokasi(Trim(txtGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(kdStatusLokasi))
            End If

            ' Check/save Data
            Dim _noPenerimaan As String = ""

            Dim _counter As Integer = 1
            Dim _recordExisted As Boolean = False
            Dim _penerimaanHD As New PenerimaanHD
            With _penerimaanHD
                _recordExisted = False



                .Noterima = New SqlTypes.SqlString(txtNoPenerimaan.Text)

                ' Existence is tested with the raw, untrimmed text before any number is generated.
                ' This flag alone later decides between Update and Insert.
                _recordExisted = _penerimaanHD.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                ' When no number is typed, one is generated from the current date and written back
                ' into txtNoPenerimaan. Detail saves and posting that follow in the same request
                ' then use that number.
                If Len(Trim(txtNoPenerimaan.Text)) = 0 Then

                    _noPenerimaan = _penerimaanHD.GenerateNoPenerimaan(Date.Now)
                    .Noterima = New SqlTypes.SqlString(Trim(_noPenerimaan))
                    txtNoPenerimaan.Text = Trim(_noPenerimaan)
                Else
                    .Noterima = New SqlTypes.SqlString((Trim(txtNoPenerimaan.Text)))
                End If

                ' The receipt date text must be in dd-MM-yyyy form, because it is parsed with that
                ' exact pattern.
                .Tgterima = New SqlTypes.SqlDateTime(CommonFunction.CDate(txtTglTerima.Text, "dd-MM-yyyy"))
                .TgJtTempo = New SqlTypes.SqlDateTime(cal2.selectedDate)
                .Nokirim = New SqlTypes.SqlString(Trim(txtNoKirim.Text))
                .TglFaktur = calTglFaktur.selectedDate


                .JnBayar = New SqlTypes.SqlString(Trim(ddlJenisPembayaran.SelectedItem.Value))


                ' Payment type "01" blanks the tax-invoice number and date and clears the return
                ' flag. "02" takes them from the form. Any other value leaves these three fields
                ' unassigned.
                Select Case ddlJenisPembayaran.SelectedItem.Value
                    Case "01"
                        .NoFPajak = New SqlTypes.SqlString(String.Empty)
                        .TglFPajak = New SqlTypes.SqlString(String.Empty)
                        .NotaRetur = New SqlTypes.SqlBoolean(False)
                    Case "02"
                        .NoFPajak = New SqlTypes.SqlString(Trim(txtNoFPajak.Text))

                        If (Len(Trim(txtTglFPajak.Text)) = 0) Then
                            .TglFPajak = New SqlTypes.SqlString(String.Empty)
                        Else
                            .TglFPajak = New SqlTypes.SqlString(CommonFunction.CekDate(Trim(txtTglFPajak.Text)))
                        End If

                        .NotaRetur = New SqlTypes.SqlBoolean(chkNotaRetur.Checked)

                End Select


                .Penerima = New SqlTypes.SqlString(ddlPenerima.SelectedItem.Value)
                .Kdgudang = New SqlTypes.SqlString(Trim(txtGudang.Text))
                .Kdlokasi = New SqlTypes.SqlString(ddlLokasi.SelectedItem.Value)
                .Kdsupplier = New SqlTypes.SqlString(Trim(txtKodeSupplier.Text))
                ' These CType conversions from text throw on empty or non-numeric input, so the
                ' discount, freight, down-payment, stamp and rate boxes must all hold numbers
                ' before saving.
                .Diskonpc = New SqlTypes.SqlDouble(CType(Trim(txtHdDiskonPc.Text), Decimal))
                .Diskonrp = New SqlTypes.SqlMoney(CType(Trim(txtHdDiskonRp.Text), Decimal))
                .Ppn = New SqlTypes.SqlBoolean(chkPPn.Checked)
                ' The PPN rate stored on the header comes from application configuration, not from
                ' the page.
                .Fppn = New SqlTypes.SqlDouble(CType(DRAVANIX.Common.HisConfiguration.SetVar_PPn, Double))
                .ongkos = New SqlTypes.SqlMoney(CType(txtOngkos.Text, Decimal))
                .uangmuka = New SqlTypes.SqlMoney(CType(txtDP.Text, Decimal))
                .Meterai = New SqlTypes.SqlDouble(CType(txtMaterai.Text.ToString.Trim, Decimal))
                .Posting = New SqlTypes.SqlBoolean(fposting)
                .Validasi = New SqlTypes.SqlBoolean(opvalidasi)
                .Updater = New SqlTypes.SqlString(Me.LoggedOnUserID)
                .Lupdate1 = New SqlTypes.SqlDateTime(Date.Now)
                .Bayar = New SqlTypes.SqlBoolean(opbayar)
                .Catatan = New SqlTypes.SqlString(Trim(txtcatatan.Text))

                .MataUang = New SqlTypes.SqlString(ddlMataUang.SelectedItem.Value.Trim)
                .Kurs = New SqlTypes.SqlMoney(CType(txtKurs.Text.Trim, Decimal))
                If _recordExisted = True Then
                    _penerimaanHD.Update()
                Else
                    _penerimaanHD.Insert()
                End If
            End With
            ' The business object is released before posting, because _posting works only from the
            ' receipt number in txtNoPenerimaan.
            _penerimaanHD.Dispose()
            _penerimaanHD = Nothing


            ' Posting happens only after the header row carries Posting = True. The number passed
            ' to _Open is the generated one only when generation happened; otherwise _noPenerimaan
            ' is still blank.
            If fposting Then
                _posting()
            End If
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, _noPenerimaan)
        End Sub

        ''' <summary>
        ''' _cekQtySisa is called before anything is posted. On-order quantities change only when
        ''' History.DoPosting reports success for this receipt number.
        ''' </summary>
        Private Sub _posting()

            _cekQtySisa()
            Dim _historyBO As New DRAVANIX.BussinessRules.History()
            _historyBO.updater = Trim(Me.LoggedOnUserID)
            If _historyBO.DoPosting(transType.penerimaanBarang, txtNoPenerimaan.Text) Then
                _UpdateQtyOrder(txtNoPenerimaan.Text.Trim, False)
            End If
        End Sub

        ''' <summary>
        ''' For every detail line of the receipt, the received quantity is converted to base units
        ''' and handed to UpdateQtyOnOrder together with the _posting flag; _posting passes False.
        ''' </summary>
        Private Sub _UpdateQtyOrder(ByVal _nobukti As String, ByVal _posting As Boolean)
            Dim _penerimaandt As New penerimaanDT
            With _penerimaandt
                .Noterima = New SqlTypes.SqlString(_nobukti.Trim)

                Dim dtResult As DataTable = .SelectByNoTerima(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Dim drResult() As DataRow = dtResult.Select
                Dim _iTotalRecords As Integer
                _iTotalRecords = drResult.Length

                If _iTotalRecords > 0 Then

                    Dim iLoop As Integer
                    For iLoop = 0 To _iTotalRecords - 1
                        Dim _row As DataRow = drResult(iLoop)

                        Dim _kdbarang As String = ProcessNull.GetString(_row.Item("kdbarang"))
                        ' Quantity times factor gives base units, so 3 boxes with factor 10 send
                        ' 30 to the item's on-order update.
                        Dim _qty As Double = ProcessNull.GetDouble(_row.Item("qtyterima")) * ProcessNull.GetDouble(_row.Item("faktor"))

                        Dim _inventoryItemBO As New inventoryItem
                        With _inventoryItemBO
                            .KdBarang = New SqlTypes.SqlString(_kdbarang.Trim)
                            .Qtyoo = New SqlTypes.SqlDouble(_qty)
                            .UpdateQtyOnOrder(_posting)

                        End With
                    Next


                End If
            End With

        End Sub

        ''' <summary>
        ''' Rewrites only the descriptive header fields: dates, delivery number, payment type,
        ''' tax-invoice data, receiver and note. Amounts, warehouse, location and supplier are never
        ''' assigned here.
        ''' </summary>
        Private Sub _UpdateKeterangan()

            ' A blank receipt number stops the method with an exception before any database
            ' access.
            If Len(Trim(txtNoPenerimaan.Text)) = 0 Then
                Throw New Exception("Maaf, No. Penerimaan belum dipilih")
            End If

            ' Check/save Data


            Dim _recordExisted As Boolean = False
            Dim _penerimaanHD As New PenerimaanHD
            With _penerimaanHD
                _recordExisted = False

                .Noterima = New SqlTypes.SqlString(txtNoPenerimaan.Text)

                ' The lookup uses the untrimmed text, while the trimmed number is assigned just
                ' below for the update itself.
                _recordExisted = _penerimaanHD.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                .Noterima = New SqlTypes.SqlString((Trim(txtNoPenerimaan.Text)))
                .Tgterima = New SqlTypes.SqlDateTime(CommonFunction.CDate(txtTglTerima.Text, "dd-MM-yyyy"))
                .TgJtTempo = New SqlTypes.SqlDateTime(cal2.selectedDate)
                .Nokirim = New SqlTypes.SqlString(Trim(txtNoKirim.Text))


                .JnBayar = New SqlTypes.SqlString(Trim(ddlJenisPembayaran.SelectedItem.Value))


                Select Case ddlJenisPembayaran.SelectedItem.Value
                    Case "01"
                        .NoFPajak = New SqlTypes.SqlString(String.Empty)
                        .TglFPajak = New SqlTypes.SqlString(String.Empty)
                        .NotaRetur = New SqlTypes.SqlBoolean(False)
                    Case "02"
                        .NoFPajak = New SqlTypes.SqlString(Trim(txtNoFPajak.Text))

                        If (Len(Trim(txtTglFPajak.Text)) = 0) Then
                            .TglFPajak = New SqlTypes.SqlString(String.Empty)
                        Else
                            .TglFPajak = New SqlTypes.SqlString(CommonFunction.CekDate(Trim(txtTglFPajak.Text)))
                        End If

                        .NotaRetur = New SqlTypes.SqlBoolean(chkNotaRetur.Checked)

                End Select

                .Penerima = New SqlTypes.SqlString(ddlPenerima.SelectedItem.Value)
                .Updater = New SqlTypes.SqlString(Me.LoggedOnUserID)
                .Lupdate1 = New SqlTypes.SqlDateTime(Date.Now)
                .Catatan = New SqlTypes.SqlString(Trim(txtcatatan.Text))
                ' Unlike _save, this method never inserts; a receipt number that is not found
                ' raises an exception.
                If _recordExisted = True Then
                    .UpdateKeterangan()
                Else
                    Throw New Exception("Maaf, No. Penerimaan ini tidak ada")
                End If
            End With
            _penerimaanHD.Dispose()
            _penerimaanHD = Nothing
            ' The reload passes a blank number, so _Open decides which receipt to show.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "")

        End Sub

#Region " ====== DETAIL ITEM ====== "

        ''' <summary>
        ''' fpostingdt becomes the Posting flag of the detail line.
        ''' </summary>
        Private Sub AddNewPenerimaan(Optional ByVal fpostingdt As Boolean = False, Optional ByVal opnobatch As String = "", Optional ByVal facc As Double = 1)

            Me.Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If

            ' Saving the header first guarantees txtNoPenerimaan holds a stored receipt number
            ' before the line is written under it.
            _save()

            Dim _penerimaanDT As New penerimaanDT
            Dim _result As Boolean = False
            Dim _isExist As Boolean = False
            With _penerimaanDT
                ' An empty CounterTerima means a new line, so the per-item check runs. Otherwise the
                ' line is looked up by CounterTerima to choose Update or Insert.
                If Len(Trim(Penerimaan_AddNewRow_txtCounterTerima.Text)) = 0 Then
                    _isExist = False

                    ' _CekPerItem is called only on this new-line path, never when an existing
                    ' line is edited.
                    _CekPerItem()
                Else
                    .Noterima = New SqlTypes.SqlString(Trim(txtNoPenerimaan.Text))
                    .CounterTerima = New SqlTypes.SqlGuid(Trim(Penerimaan_AddNewRow_txtCounterTerima.Text))
                    _isExist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
                End If

                .Noterima = New SqlTypes.SqlString(Trim(txtNoPenerimaan.Text))
                ' CounterTerima is set only when the entry row carries one, so for a new line it
                ' stays unassigned before Insert.
                If Len(Penerimaan_AddNewRow_txtCounterTerima.Text.ToString.Trim) > 0 Then
                    .CounterTerima = New SqlTypes.SqlGuid(Trim(Penerimaan_AddNewRow_txtCounterTerima.Text))
                End If

                If Len(Penerimaan_AddNewRow_txtCounter.Text.ToString.Trim) > 0 Then
                    .Counter = New SqlTypes.SqlGuid(Trim(Penerimaan_AddNewRow_txtCounter.Text))
                End If
                .Kdbarang = New SqlTypes.SqlString(Trim(Penerimaan_AddNewRow_txtKodeItem.Text))
                .Satuan = New SqlTypes.SqlString(Trim(Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value))
                .Faktor = New SqlTypes.SqlDouble(CType(Trim(Penerimaan_AddNewRow_txtFaktor.Text), Double))
                ' Harga is stored in local currency as price times rate, so 2.50 at a rate of
                ' 15000 gives 37500. Harga2 keeps the unconverted price typed in the row.
                .Harga = New SqlTypes.SqlMoney(CType(Trim(Penerimaan_AddNewRow_txtharga.Text), Decimal) * CType(Trim(Penerimaan_AddNewRow_txtKurs.Text), Decimal))
                .Qtyterima = New SqlTypes.SqlDouble(CType(Trim(Penerimaan_AddNewRow_txtKuantitas.Text), Double))
                .Diskonpc = New SqlTypes.SqlDouble(CType(Trim(Penerimaan_AddNewRow_txtDiskonPc.Text), Double))
                .Diskonrp = New SqlTypes.SqlMoney(CType(Trim(Penerimaan_AddNewRow_txtDiskonRp.Text), Double))
                .Diskonpc2 = New SqlTypes.SqlDouble(CType(Trim(Penerimaan_AddNewRow_txtDiskonPc2.Text), Double))
                .Diskonrp2 = New SqlTypes.SqlMoney(CType(Trim(Penerimaan_AddNewRow_txtDiskonRp2.Text), Double))
                .Harga2 = New SqlTypes.SqlMoney(CType(Trim(Penerimaan_AddNewRow_txtharga.Text), Decimal))

                ' The Acc checkbox is stored in Lebih as the number 1 when checked and 0 when not.
                Dim _acc As Integer
                If Penerimaan_AddNewRow_txtAcc.Checked Then
                    _acc = 1
                Else
                    _acc = 0
                End If
                .Lebih = New SqlTypes.SqlDouble(_acc)

                .Nopesan = New SqlTypes.SqlString(Trim(Penerimaan_AddNewRow_txtNoPesan.Text))
                .Bonus = New SqlTypes.SqlBoolean(CType((Penerimaan_AddNewRow_chkBonus.Checked), Boolean))
                .Posting = New SqlTypes.SqlBoolean(fpostingdt)

                .Nobatch = New SqlTypes.SqlString(Trim(Penerimaan_AddNewRow_txtNoBatch.Text))

                ' An expiry text is parsed as dd-MM-yyyy and reformatted with DStr; an empty box
                ' stores an empty string.
                If Len(Trim(Penerimaan_AddNewRow_txtExpired.Text)) > 0 Then
                    .Expired = New SqlTypes.SqlString(CommonFunction.DStr(CommonFunction.CDate(Trim(Penerimaan_AddNewRow_txtExpired.Text), "dd-MM-yyyy")))
                Else
                    .Expired = New SqlTypes.SqlString(String.Empty)
                End If

                If _isExist Then
                    .CounterTerima = New SqlTypes.SqlGuid(Penerimaan_AddNewRow_txtCounterTerima.Text)
                    _result = .Update()
                Else
                    _result = .Insert()
                End If

                ' The grid refresh and the clearing of the entry row happen only on success, so a
                ' failed write leaves the user's input in place.
                If _result Then
                    UpdateViewGridPenerimaan()
                    clearAddNewRow()
                End If
            End With
            _penerimaanDT.Dispose()
            _penerimaanDT = Nothing
        End Sub

        ''' <summary>
        ''' Rebuilds the detail grid and every total from the lines stored for the current receipt
        ''' number; it never reads the entry row.
        ''' </summary>
        Private Sub UpdateViewGridPenerimaan()
            Dim _penerimaanDT As New penerimaanDT
            Dim _total As Double = 0
            Dim _subTotal As Double = 0
            Dim _totalAkhir As Double = 0
            Dim _totalDiskon As Double = 0
            Dim _grandTotal As Double = 0
            Dim _totPpn As Double = 0
            Dim _penyesuaian As Decimal = 0
            Dim _pembulatan As Decimal = 0
            Dim _asuransi As Double = 0

            Dim _kurs As Double = 1

            Dim dtResult As DataTable

            With _penerimaanDT
                .Noterima = New SqlTypes.SqlString(Trim(txtNoPenerimaan.Text))
                dtResult = .SelectByNoTerima(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End With
            _penerimaanDT.Dispose()
            _penerimaanDT = Nothing

            Dim drResult() As DataRow = dtResult.Select
            Dim _iTotalRecords As Integer
            _iTotalRecords = drResult.Length
            ' Totals are the sum of the "subtotal" column. The displayed rate is the largest Kurs
            ' among the lines, but never below 1, since it starts at 1; rows with rates 1 and
            ' 14500 show 14500.
            If _iTotalRecords > 0 Then
                Dim iLoop As Integer
                Dim _subTotal1 As Double = 0
                For iLoop = 1 To _iTotalRecords
                    _subTotal1 = CDbl(drResult(iLoop - 1).Item("subtotal"))
                    _total += _subTotal1

                    If _kurs < CDbl(drResult(iLoop - 1).Item("Kurs")) Then
                        _kurs = CDbl(drResult(iLoop - 1).Item("Kurs"))
                    End If
                Next
            End If
            txtKurs.Text = Format(_kurs, "#,##0.00")

            gridPenerimaan.DataSource = dtResult.DefaultView
            gridPenerimaan.DataBind()

            ' The same view bound to the grid is kept in session under "DictatedDV" for use
            ' elsewhere on the page.
            Session("DictatedDV") = dtResult.DefaultView

            lblTotal.Text = Format(_total, "#,##0.00")

            ' The PPN percentage comes from lblPPn and the discount percentage from txtHdDiskonPc;
            ' these conversions throw if either box is not numeric.
            _totPpn = CType(lblPPn.Text, Double)

            _totalDiskon = CType(txtHdDiskonPc.Text, Double)
            _asuransi = CType(txtMaterai.Text, Double)
            _penyesuaian = CType(txtOngkos.Text, Decimal)
            _pembulatan = CType(txtDP.Text, Decimal)

            ' Despite its name, _grandTotal is the header discount amount. A total of 1,000,000
            ' with a discount of 10 gives 100,000.
            _grandTotal = (_total * _totalDiskon) / 100

            If Not chkPPn.Checked Then
                _totalAkhir = _total - _grandTotal + _asuransi + _penyesuaian - _pembulatan
                txtPPn.Text = "0.00"
            Else
                ' With PPN: 1,000,000 - 100,000 + 11% of 900,000 (99,000) + stamp 10,000 + freight
                ' 5,000 - down payment 50,000 = 964,000.
                _totalAkhir = _total - _grandTotal + (((_total - _grandTotal) * _totPpn) / 100) + _asuransi + _penyesuaian - _pembulatan
                txtPPn.Text = Format(((_total - _grandTotal) * _totPpn) / 100, "#,##0.00")
            End If
            ' The rupiah discount box is overwritten with the computed amount. _save stores
            ' whatever this box held when it ran, and AddNewPenerimaan calls _save before this
            ' refresh.
            txtHdDiskonRp.Text = Format(_grandTotal, "#,##0.00")

            lblTotalAkhir.Text = Format(_totalAkhir, "#,##0.00")

        End Sub

        ''' <summary>
        ''' The line removed is the one whose CounterTerima is in the entry row's box. The row is
        ''' then cleared, and the grid and totals are recomputed.
        ''' </summary>
        Private Sub _deletePenerimaan(ByVal ItemID As String)
            Dim _PenerimaanDT As New penerimaanDT
            With _PenerimaanDT
                .Noterima = New SqlTypes.SqlString(txtNoPenerimaan.Text)
                .CounterTerima = New SqlTypes.SqlGuid(Penerimaan_AddNewRow_txtCounterTerima.Text)
                .Delete()
            End With
            _PenerimaanDT.Dispose()
            _PenerimaanDT = Nothing
            clearAddNewRow()
            UpdateViewGridPenerimaan()
        End Sub

        ''' <summary>
        ''' Removes every detail line of the receipt. The header, the grid and the totals are left
        ''' as they are; callers must refresh them.
        ''' </summary>
        Private Sub _deleteAllPenerimaan()
            Dim _penerimaanDT As New penerimaanDT
            With _penerimaanDT
                .Noterima = New SqlTypes.SqlString(Trim(txtNoPenerimaan.Text))

                .DeleteBynoTerima()
            End With
            _penerimaanDT.Dispose()
            _penerimaanDT = Nothing
        End Sub

#End Region

#End Region


        Private Sub _OpenPesanan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)


        End Sub

    End Class

End Namespace
