' Code-behind for a web page that opens, navigates, recalculates and deletes one header record
' keyed by txtNoResep and txtNoReg, and fills a line-entry form for it. Toolbar clicks and button
' events route into _Open, which reads the header through ResepRiHd and copies its fields into the
' controls, or resets them when a current-record lookup finds nothing. prepareScreen and
' clearAddNewRow return the page and the entry row to defaults taken from setting parameters. The
' number in txtNoBuktiResep is reloaded separately through _OpenNomorfmUtama after each open, and
' then the toolbar and grid are refreshed.
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports eWorld.UI
Imports DRAVANIX.Common
Imports DRAVANIX.Common.HisConfiguration
Imports DRAVANIX.Common.Methods
Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
    Partial Public Class ResepRi2
        Inherits PageBase
#Region "properties"
#End Region

#Region "procedure"

        Private Sub AddNewRow_txtAturanPakai_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtAturanPakai.TextChanged
            ' Looks up the entered code in its trimmed, uppercase form and shows the matching
            ' description, or "***" when no current record matches.
            Dim _al As New DRAVANIX.BussinessRules.aturanpakai
            With _al
                .kdAturan = AddNewRow_txtAturanPakai.Text.Trim().ToUpper
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_lblAturanPakai.Text = .ketAturan.ToString.Trim().ToUpper
                Else
                    AddNewRow_lblAturanPakai.Text = "***"
                End If
            End With
            _al.Dispose()
        End Sub
        ''' <summary>
        ''' On a successful recalculation the current record is reopened and the screen is rebuilt
        ''' in the same order as toolbar navigation. When the recalculation returns False, the
        ''' screen is left unchanged.
        ''' </summary>
        Private Sub btnReCalculate_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnReCalculate.Click
            Dim _ReCalculate As New DRAVANIX.BussinessRules.HitungHargaResep
            With _ReCalculate
                .NoResep = Trim(txtNoResep.Text)
                .Lupdate1 = Date.Now
                ' The updater is stored as the trimmed, uppercased logged-on user ID, and the
                ' timestamp is the server's local time.
                .Updater = UCase(Trim(LoggedOnUserID))
                If .ReCalculatePriceRI Then
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()
                End If
            End With
            _ReCalculate.Dispose()
        End Sub
        Private Sub ddlJenisPasien_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlJenisPasien.SelectedIndexChanged
            ' When the company payment type is chosen, the company panel is shown and its
            ' validator is pointed at lblKodePerusahaan. Any other type hides the panel and clears
            ' the validator's target.
            If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                CommonFunction.ShowPanel(pnlInstansi, True)
                rfvInstansi.ControlToValidate = "lblKodePerusahaan"
            Else
                CommonFunction.ShowPanel(pnlInstansi, False)
                rfvInstansi.ControlToValidate = ""
            End If
            ' The company code and name are cleared on every change, so a stale company cannot
            ' carry over to a new patient type.
            lblKodePerusahaan.Text = String.Empty
            lblPerusahaan.Text = String.Empty
        End Sub
        ''' <summary>
        ''' Finds the header by the number typed in txtNoBuktiRi. The two numbers must be written
        ''' into the text boxes before _Open runs, because _Open reads its key from txtNoResep.
        ''' </summary>
        Private Sub _OpenNobukti()
            Dim _ResepRIHd As New DRAVANIX.BussinessRules.ResepRiHd
            With _ResepRIHd
                .NoBuktiRI = txtNoBuktiRi.Text.Trim
                If .SelectOne_ByNobuktiRi().Rows.Count > 0 Then
                    txtNoResep.Text = .Noresep.Value.Trim
                    txtNoBuktiResep.Text = .Nomorfm.Value.Trim
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                Else
                    ' If no match is found, only the two number fields are cleared; the other
                    ' fields keep their current values.
                    txtNoResep.Text = String.Empty
                    txtNoBuktiResep.Text = String.Empty
                End If
            End With
            _ResepRIHd.Dispose()
        End Sub
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                ' Print and Void are hidden no matter what rights the user has.
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                ' Bayar and adding rows are enabled only with edit rights on this module.
                btnBayar.Enabled = Me.AllowEdit(MODULE_ID)
                btnAddNewRow.Enabled = Me.AllowEdit(MODULE_ID)
            End With
        End Sub
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            ' For Next and Previous, the add-row panel is hidden and reset before the move. After
            ' _Open, the second number, the toolbar state and the grid are reloaded in that order.
            Select Case e
                Case CSSToolbarItem.tidSave
                    ' _post is set before _save, so the toolbar Save posts the record.
                    _post = True
                    _save(_post)
                Case CSSToolbarItem.tidDelete
                    ' prepareScreen runs even when the number is blank and nothing was deleted, so
                    ' Delete always leaves an empty screen.
                    _deleteNoResep()
                    prepareScreen()
                Case CSSToolbarItem.tidNew
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    prepareScreen()
                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.NextRecord)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()
                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.PreviousRecord)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()
                Case CSSToolbarItem.tidSave
                    _save(False)

            End Select
        End Sub
        Private Function ReadQueryString() As Boolean
            ' Both "reg" and "rsp" are uppercased and "jf" is lowercased for later comparisons.
            _tgl = Request.QueryString("tgl")
            _noreg = Request.QueryString("reg").ToUpper
            _noresep = Request.QueryString("rsp").ToUpper
            _jnfilter = Request.QueryString("jf").ToLower

            ' Returns True only when "jf" has non-blank content; for example, "jf= " trims to an
            ' empty string and gives False.
            Return Len(Trim(_jnfilter)) > 0
        End Function
        Private Sub initField()
            ' The purchase-location list is rebuilt with the fixed values "0" and "1". _Open
            ' selects between them using the stored byrfm flag.
            ddlLokPemb.Items.Clear()
            ddlLokPemb.Items.Add(New ListItem("RAWAT INAP", "0"))
            ddlLokPemb.Items.Add(New ListItem("FARMASI", "1"))
            SetDropDownLisToStdData(ddlJenisPenjualan, Methods.GetSettingParameter("fldjnjual", HisConfiguration.AppId), False)
            SelectListItem(ddlJenisPenjualan, Methods.GetSettingParameter("jnjualri", HisConfiguration.AppId))
            SetDropDownLisToStdData(ddlJenisPasien, Methods.GetSettingParameter("fldjnpsnrs", HisConfiguration.AppId), False)
            ' Shows the company panel only if the default patient type selected by
            ' SetDropDownLisToStdData is the company payment code.
            If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                CommonFunction.ShowPanel(pnlInstansi, True)
            Else
                CommonFunction.ShowPanel(pnlInstansi, False)
            End If
        End Sub
        ''' <summary>
        ''' Puts the page into new-entry state. Date, time and shift come from the server clock, and
        ''' the warehouse, doctor and tax text come from setting parameters.
        ''' </summary>
        Private Sub prepareScreen()
            txtNoBuktiRi.Text = String.Empty
            txtNoResep.Text = String.Empty
            txtNoBuktiResep.Text = String.Empty
            txtShift.Text = String.Empty
            txtTanggal.Text = Format(Now, "dd-MM-yyyy")
            txtJam.Text = Format(Now, "HH:mm")
            ' The shift is worked out from the time as an HHmm integer; for example, 14:05 becomes
            ' 1405.
            txtShift.Text = Trim(GetShift(CInt(Format(Now, "HHmm"))))
            txtNoReg.Text = String.Empty

            ' An existing _kdgudang is kept; the "gdri" setting is used only when it is blank.
            If _kdgudang.Trim.Length = 0 Then _kdgudang = Methods.GetSettingParameter("gdri", HisConfiguration.AppId)

            ' txtKodeGudang has to be set here, before clearAddNewRow, because that method builds
            ' the location list from this code.
            txtKodeGudang.Text = Trim(_kdgudang)
            _OpenGudang()
            txtKodeDokter.Text = Trim(Methods.GetSettingParameter("dokterfm", HisConfiguration.AppId))
            _OpenDokter()
            _OpenRegistrasiRI()
            chkPPn.Checked = True
            chkPosting.Checked = False
            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"
            lblPPn.Text = "0.00"
            txtHdDiskonRp.Text = "0.00"
            txtHdDiskonPc.Text = "0.00"
            lblKetPPn.Text = Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)
            initField()
            clearAddNewRow()
            UpdateViewGridResep()
            setToolbarVisibleButton()
            CommonFunction.ShowPanel(pnlposting, False)
            HidePanel()
            ' A user whose ID matches the "prcctrusr" setting, compared case-insensitively, can
            ' always edit the price and difference fields. For anyone else, those fields can be
            ' edited only when "rubahharga" is "1".
            If (UCase(Trim(LoggedOnUserID)) = UCase(Methods.GetSettingParameter("prcctrusr", HisConfiguration.AppId))) Then
                AddNewRow_txtHarga.ReadOnly = False
                AddNewRow_txtSelisih.ReadOnly = False
            Else
                AddNewRow_txtHarga.ReadOnly = IIf(Methods.GetSettingParameter("rubahharga", HisConfiguration.AppId) = "1", False, True)
                AddNewRow_txtSelisih.ReadOnly = AddNewRow_txtHarga.ReadOnly
            End If
            btnReCalculate.Enabled = False
            ' Removes any client-side OnClick attribute that an earlier opened record may have
            ' attached to btnBayar.
            btnBayar.Attributes.Remove("OnClick")
            AddNewRow_ddlKodeKemasanR.Enabled = True
            AddNewRow_txtJumlahO.ReadOnly = False
            AddNewRow_ddlKodeKemasanO.Enabled = True
        End Sub
        ''' <summary>
        ''' Resets the entry row to its defaults: the R option checked, the unit option selected,
        ''' the O quantity at 1.00 and every amount at 0.00.
        ''' </summary>
        Private Sub clearAddNewRow()
            txtCounter.Text = String.Empty
            ddlLokasi.Enabled = True
            ddlLokasi.Items.Clear()
            ' The location list depends on the current warehouse code, so this must run after
            ' txtKodeGudang has been filled.
            SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkri", HisConfiguration.AppId))
            SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
            AddNewRow_lblUangR.Text = GetUangRBbs(AddNewRow_ddlUangR)
            chkR.Checked = True
            CommonFunction.ShowPanel(PanelPilihResep, False)
            CommonFunction.ShowPanel(pnlUangR, True)
            CommonFunction.ShowPanel(pnlJmlKemasR, True)
            CommonFunction.ShowPanel(pnlJmlKemasO, True)
            ddlR.Items.Clear()
            AddNewRow_txtKodeBarang.Enabled = True
            AddNewRow_txtKodeBarang.Text = String.Empty
            chkNonStock.Checked = False
            chkJamin.Enabled = False
            chkJamin.Checked = False
            AddNewRow_lblNamaBarang.Text = String.Empty
            lblKadar.Text = "0"
            lblKdSatuan.Text = String.Empty
            lblSatuanKc.Text = String.Empty
            lblPotong.Text = "0"
            AddNewRow_rbtnSatuan.Enabled = True
            AddNewRow_rbtnKadar.Enabled = True
            AddNewRow_rbtnSatuan.Checked = True
            AddNewRow_rbtnKadar.Checked = False
            AddNewRow_txtJumlahObat.Text = "0.00"
            AddNewRow_Satuan.Text = String.Empty
            AddNewRow_txtJumlahR.Text = "0.00"
            lblErrorJmlR.Text = String.Empty
            SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
            AddNewRow_lblNamaKemasanR.Text = String.Empty
            AddNewRow_lblHargaKemasanR.Text = "0.00"
            AddNewRow_txtJumlahO.Text = "1.00"

            SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
            ' The O packaging list starts at the item named by the "embalace" setting, while the R
            ' packaging list keeps the default from SetDropDownLisToEmbalace.
            SelectListItem(AddNewRow_ddlKodeKemasanO, Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
            AddNewRow_lblNamaKemasanO.Text = String.Empty
            AddNewRow_lblHargaKemasanO.Text = "0.00"
            AddNewRow_Hasil.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            AddNewRow_TglExpired.Text = String.Empty
            AddNewRow_txtDiskon.Text = "0.00"
            AddNewRow_txtHarga.Text = "0.00"
            AddNewRow_txtSelisih.Text = "0.00"
            AddNewRow_chkCito.Checked = False
            AddNewRow_txtTotal.Text = "0.00"
            AddNewRow_txtAturanPakai.Text = String.Empty
            AddNewRow_lblAturanPakai.Text = String.Empty
            AddNewRow_txtQtyDitagih.Text = "0.00"
            AddNewRow_txtHpr.Text = "0.00"
            AddNewRow_txtHargaDsr.Text = "0.00"
            AddNewRow_txtMarkUp.Text = "0.00"
            AddNewRow_txtCoverage.Text = "0.00"
            AddNewRow_ddlKodeKemasanR.Enabled = True
            AddNewRow_txtJumlahO.ReadOnly = False
            AddNewRow_ddlKodeKemasanO.Enabled = True
            lblLabel.Text = String.Empty

        End Sub
        Private Sub GetKeterangan()
            _OpenGudang()
        End Sub
        ''' <summary>
        ''' Works out one line's total from the entry fields. Each text value is converted
        ''' implicitly, so a non-numeric field raises a conversion error.
        ''' </summary>
        Private Sub hitungTotaldt()
            Dim _diskonPC, _diskonRp As Double
            Dim _harga, _selisih As Decimal
            Dim _hargakemasanR, _hargakemasanO As Double
            Dim _Qty, _JmlR, _JmlO As Double

            _Qty = AddNewRow_Hasil.Text
            _harga = AddNewRow_txtHarga.Text
            _selisih = AddNewRow_txtSelisih.Text
            _diskonPC = AddNewRow_txtDiskon.Text
            _hargakemasanR = AddNewRow_lblHargaKemasanR.Text
            _hargakemasanO = AddNewRow_lblHargaKemasanO.Text

            ' The R amount depends on both the selected R option and the current company code.
            Dim _hargabakuR As Double = CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
            Dim _subTotal As Double
            ' The price part and the difference part are each discounted and passed through pbulat
            ' with 50 separately. For example, quantity 2, price 1000 and a 10% discount give 2 ×
            ' 1000 × 0.9 = 1800 before pbulat.
            _subTotal = CommonFunction.pbulat(_Qty * CDbl(_harga) * (1 - (_diskonPC / 100)), 50) + CommonFunction.pbulat(_Qty * CDbl(_selisih) * (1 - (_diskonPC / 100)), 50)
            ' The two packaging prices and the R amount are added after the discount, so the line
            ' discount never reduces them.
            _subTotal = _subTotal + _hargakemasanR + _hargakemasanO + _hargabakuR
            AddNewRow_txtTotal.Text = Format(_subTotal, "#,##0.00")
            ' The label is rewritten with the R amount actually used, so it matches the total.
            AddNewRow_lblUangR.Text = _hargabakuR

        End Sub
        Private Sub hitungTotal()

        End Sub
        ''' <summary>
        ''' Returns True when the R quantity is above zero or the R option is unchecked. For
        ''' example, a checked R option with quantity 0 gives False.
        ''' </summary>
        Private Function CekRacikan() As Boolean
            Dim _jmlR As Double = AddNewRow_txtJumlahR.Text
            Dim _Rchecked As Boolean = chkR.Checked
            Dim _isResult As Boolean = False
            If (_jmlR > 0 Or _Rchecked = False) Then
                _isResult = True
            Else
                _isResult = False
            End If
            Return _isResult
        End Function
        Private Sub HidePanel()

        End Sub
        ''' <summary>
        ''' Returns the Posting flag of the detail rows found by both numbers, or False when no row
        ''' matches.
        ''' </summary>
        Private Function cekPosting() As Boolean
            Dim _isPosting As Boolean
            Dim _ResepFarmasiDtL As New DRAVANIX.BussinessRules.ResepRiDt
            With _ResepFarmasiDtL
                .Noresep = txtNoResep.Text.Trim

                .Nomorfm = txtNoBuktiResep.Text.Trim
                If .SelectByNoResepNomorFM().Rows.Count > 0 Then

                    _isPosting = .Posting.Value
                Else
                    _isPosting = False
                End If
            End With
            _ResepFarmasiDtL.Dispose()
            Return _isPosting
        End Function
        ''' <summary>
        ''' Reads a header by txtNoResep, or by Max when Max is not blank, together with txtNoReg,
        ''' moving in the requested direction. The result is copied into the page.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional Max As String = "", Optional bupdate As Boolean = False)
            Dim _ResepRiHd As New DRAVANIX.BussinessRules.ResepRiHd
            With _ResepRiHd
                If Len(Trim(Max)) = 0 Then
                    .Noresep = txtNoResep.Text
                Else
                    .Noresep = Trim(Max)
                End If
                .Noreg = Trim(txtNoReg.Text)

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' initField refills the dropdowns before the stored values are selected;
                    ' running it afterwards would undo those selections.
                    initField()
                    txtNoResep.Text = .Noresep.Value
                    txtShift.Text = .Shift.Value.Trim
                    txtTanggal.Text = Format(.Tglresep.Value.Date, "dd-MM-yyyy")
                    ' The stored time is split into two-character ends; for example, "0930" is
                    ' shown as "09:30".
                    txtJam.Text = Left(.Jamresep.Value, 2) & ":" & Right(.Jamresep.Value, 2)
                    txtNoBuktiRi.Text = Trim(.NoBuktiRI.Value)
                    txtNoReg.Text = .Noreg.Value.Trim
                    _OpenRegistrasiRI()
                    lblNoRm.Text = .nocm.Value.Trim
                    lblKodePerusahaan.Text = .kdinstansi.Value.Trim
                    lblPerusahaan.Text = .nminstansi.Value.Trim
                    txtKodeDokter.Text = .Dokter.Value.Trim
                    _OpenDokter()
                    ' The stored flag is made absolute before it is matched against the "0"/"1"
                    ' list; for example, -1 selects the item with value "1".
                    SelectListItem(ddlLokPemb, Trim(CStr(Math.Abs(CInt(.byrfm.Value)))))
                    SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                    SelectListItem(ddlJenisPasien, Trim(.Tipepasien.Value))
                    ' Panel visibility here depends on lblKdTipeP, which _OpenRegistrasiRI fills,
                    ' not on the patient-type dropdown selected just above.
                    If lblKdTipeP.Text.Trim = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                        CommonFunction.ShowPanel(pnlInstansi, True)
                    Else
                        CommonFunction.ShowPanel(pnlInstansi, False)
                    End If
                    txtKodeGudang.Text = .Kdgudang.Value.Trim
                    _OpenGudang()
                    lbtnNamaPasienInfo.Text = Trim(lbtnNamaPasien.Text) & "<br />" & Trim(lblNamaDokter.Text) & "<br />" & Trim(lblPerusahaan.Text)
                    ' The location list is rebuilt only when bupdate is False, so an update keeps
                    ' the user's current location choice.
                    If (bupdate = False) Then
                        SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    End If
                    chkPPn.Checked = .PPn.Value
                    lblKetPPn.Text = .FPPn.Value
                    chkPosting.Checked = .Posting.Value
                    ' _Cekposting keeps the posted state of the loaded header for later checks.
                    _Cekposting = Me.chkPosting.Checked

                Else
                    ' If Next or Previous finds no record, the object is disposed and the method
                    ' exits without changes, so the user stays on the current record. Only a
                    ' failed current-record lookup resets the screen.
                    If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                        _ResepRiHd.Dispose()
                        Exit Sub
                    End If
                    txtNoResep.Text = String.Empty
                    txtNoBuktiResep.Text = String.Empty
                    txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                    txtJam.Text = Format(Now, "HH:mm")
                    txtShift.Text = Trim(GetShift(CInt(Format(Now, "HHmm"))))
                    txtNoReg.Text = String.Empty
                    txtKodeDokter.Text = String.Empty
                    lblNamaDokter.Text = String.Empty
                    ' In this reset the warehouse comes from "gdrj", whereas prepareScreen uses
                    ' _kdgudang or "gdri".
                    txtKodeGudang.Text = Methods.GetSettingParameter("gdrj", HisConfiguration.AppId)
                    _OpenGudang()
                    lbtnNamaPasienInfo.Text = String.Empty
                    lblNoRm.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty
                    lblKdRuang.Text = String.Empty
                    lblNmRuang.Text = String.Empty
                    lblKdKelas.Text = String.Empty
                    lblNmKelas.Text = String.Empty
                    lblNoTT.Text = String.Empty
                    lblKdTipeP.Text = String.Empty
                    lblNmTipeP.Text = String.Empty
                    lblKodePerusahaan.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    chkPPn.Checked = True
                    chkPosting.Checked = False
                    lblTotal.Text = "0.00"
                    lblTotalSelisih.Text = "0.00"
                    lblPPn.Text = "0.00"
                    txtHdDiskonRp.Text = "0.00"
                    txtHdDiskonPc.Text = "0.00"
                    lblKetPPn.Text = Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)
                    initField()
                    clearAddNewRow()
                    UpdateViewGridResep()
                    setToolbarVisibleButton()
                    CommonFunction.ShowPanel(pnlposting, False)
                    btnReCalculate.Enabled = False
                    btnBayar.Attributes.Remove("OnClick")
                End If
            End With
            _ResepRiHd.Dispose()

            ' Binding runs after both a successful load and a current-record reset, but not on the
            ' early exit.
            Page.DataBind()
        End Sub
        ''' <summary>
        ''' Does nothing when no number is loaded. Otherwise the detail rows are removed through
        ''' _deleteAllResep before the header itself is deleted.
        ''' </summary>
        Private Sub _deleteNoResep()
            If Len(txtNoResep.Text.Trim) = 0 Then Exit Sub

            _deleteAllResep()
            Dim _ResepRiHd As New DRAVANIX.BussinessRules.ResepRiHd
            With _ResepRiHd
                .Noresep = Trim(txtNoResep.Text)
                .NoBuktiRI = txtNoBuktiRi.Text.Trim
                .Updater = LoggedOnUserID
                ' On success the screen is cleared here. The Delete toolbar case then calls
                ' prepareScreen again.
                If .Delete Then
                    prepareScreen()
                End If
            End With
            _ResepRiHd.Dispose()
        End Sub

#End Region

    End Class
End Namespace
