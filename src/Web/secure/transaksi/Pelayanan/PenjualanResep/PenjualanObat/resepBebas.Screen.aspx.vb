' Drives the entry screen for a walk-in medicine sale: it handles the toolbar commands, resets the
' header and item-entry fields, works out a line total, checks whether an institution covers an
' item, computes the patient's age and loads the patient's data. Approve, Save and Delete each
' call IsPosting first, so a record that is already posted in the database is refused before _save
' or _deleteNoResep runs. prepareScreen sets header defaults and then calls clearAddNewRow,
' UpdateViewGridResep and setToolbarVisibleButton. _initToolbarAfterPosting switches the page to
' the read-only posted layout. The fields _kdgudang, _kdlokasi and _post carry state between these
' handlers.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
Partial Public Class resepBebas
    Inherits PageBase

    ''' <summary>
    ''' Passes the receipt number, the current time and the upper-cased user id to
    ''' ReCalculatePriceBBS. The current record is reopened only when that call returns True, so the
    ''' screen shows the recalculated prices only after a successful run. The calculator object is
    ''' disposed on both paths.
    ''' </summary>
    Private Sub btnReCalculate_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReCalculate.Click
        Dim oHargaResep As New DRAVANIX.BussinessRules.HitungHargaResep
        With oHargaResep
            .NoResep = Trim(txtNoResep.Text)
            .Lupdate1 = DateTime.Now
            .Updater = UCase(Trim(LoggedOnUserID))
            If .ReCalculatePriceBBS Then
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            End If
        End With
        oHargaResep.Dispose()
        oHargaResep = Nothing
    End Sub

    Private Sub lbtnTanggungan_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles lbtnTanggungan.Click
        If txtNIP.Text.Trim.Length = 0 Then
            CommonFunction.MsgBox(Me, "Nomor Induk Pegawai (N.I.P.) belum dipilih.")
        Else
            ' The script is written straight into the response, so the dependants window opens
            ' when the page renders. The NIP is URL-encoded so that characters such as & or spaces
            ' cannot break the query string.
            Response.Write("<script language=javascript>window.open('" + UrlBase + "/secure/Parameter/Masterdata/pegawai/tanggungan.aspx?np=" & Server.UrlEncode(txtNIP.Text.Trim) & "','null','status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
        End If
    End Sub

    ''' <summary>
    ''' Print and Void are always hidden. Save, Approve and Delete are shown only when AllowEdit
    ''' grants rights for this module.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = AllowEdit(MODULE_ID.Trim)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove
                'post
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Resep ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Return
                End If
                ' _post is set before the call and also passed as _save's first argument; the
                ' plain Save command passes False there instead.
                _post = True
                _save(_post, False, False, False)
            Case CSSToolbarItem.tidVoid
                _Void()
            Case CSSToolbarItem.tidDelete
                ' Uses the same posted check as Approve. After a successful delete, prepareScreen
                ' clears the form for a new entry.
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Resep ini sudah Approved; Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Return
                End If
                _deleteNoResep()
                prepareScreen()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            Case CSSToolbarItem.tidNext
                ' The entry panel is hidden and cleared before navigating, so a half-typed item
                ' row does not carry over to the next record.
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                clearAddNewRow()
                ' Next calls NextRecord and then reloads with CurrentRecord, while Previous below
                ' makes a single PreviousRecord call.
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord, "", False)
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            Case CSSToolbarItem.tidPrevious
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord, "", False)
            Case CSSToolbarItem.tidSave
                ' When the receipt is already posted, Save reloads the stored record and does not
                ' change the toolbar, unlike Approve and Delete.
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                    Return
                End If
                _save(False, False, False, False)
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the SATUAN standard field for the given user code. As a side effect it writes the
    ''' trimmed code into AddNewRow_Satuan_code, and it returns the trimmed name.
    ''' </summary>
    Private Function GetSatuanFromSTDFIELDDT(ByVal kdUser As SqlTypes.SqlString) As String
        Dim ostd As New StdfieldDT
        With ostd
            .KdField = "SATUAN"
            .KdUser = kdUser
            .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
            GetSatuanFromSTDFIELDDT = .NmKdUser.Value.Trim
        End With
        ostd.Dispose()
        ostd = Nothing

    End Function
    ''' <summary>
    ''' Same lookup under SATKADAR. It writes into the same AddNewRow_Satuan_code box as the unit
    ''' lookup, so whichever of the two runs last sets that box.
    ''' </summary>
    Private Function GetSatKadarFromSTDFIELDDT(ByVal kdUser As SqlTypes.SqlString) As String
        Dim ostd As New StdfieldDT
        With ostd
            .KdField = "SATKADAR"
            .KdUser = kdUser
            .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
            GetSatKadarFromSTDFIELDDT = .NmKdUser.Value.Trim
        End With
        ostd.Dispose()
        ostd = Nothing

    End Function

    Private Sub initField()
        ' The field codes for sale type, prescription type, sex and patient type are read from
        ' settings. Relationship and discount type below use fixed codes and pass True as the
        ' third argument.
        CommonFunction.SetDropDownLisToStdData(ddlJenisPenjualan, GetSettingParameter("fldjnjual", HisConfiguration.AppId), False)
        CommonFunction.SetDropDownLisToStdData(ddlJenisResep, GetSettingParameter("fldjnrsp", HisConfiguration.AppId), False)

        CommonFunction.SetDropDownLisToStdData(ddlKdSeks, GetSettingParameter("fldseks", HisConfiguration.AppId), False)

        CommonFunction.SetDropDownLisToStdData(ddlJenisPasien, GetSettingParameter("fldjnpsnrs", HisConfiguration.AppId), False)
        CommonFunction.SetDropDownLisToStdData(ddlHubungan, "HUBKLGPEG", True)
        CommonFunction.SetDropDownLisToStdData(ddlJenisDiskon, "TPDISKON", True)

    End Sub

    Private Sub prepareScreen()
        ' Hooks the record-lookup link to a client function and passes it the textbox's client id,
        ' so the dialog can write the chosen number back into that box.
        lbtnNoRM.Attributes.Add("OnClick", "showDialogRekamMedis('" + txtNoRM.ClientID + "');")
        txtNoRM.ReadOnly = False

        ' Warehouse and location are filled from settings only when _kdgudang is still empty. A
        ' warehouse already set on the page survives later resets.
        If _kdgudang.Trim.Length = 0 Then
            _kdgudang = GetSettingParameter("gdbbs", HisConfiguration.AppId)
            _kdlokasi = GetSettingParameter("lkbbs", HisConfiguration.AppId)
        End If

        txtKodeGudang.Text = Trim(_kdgudang)
        _OpenGudang()

        ' The list is cleared before it is refilled for the warehouse, so repeated resets do not
        ' stack duplicate locations. The remembered location is then reselected.
        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        CommonFunction.SelectListItem(ddlLokasi, Trim(_kdlokasi))
        txtNoResep.Text = String.Empty
        initField()

        txtTanggal.Text = Format(Now, "dd-MM-yyyy")
        txtJam.Text = Format(Now, "HH:mm")
        ' The shift is found from the current time as a number in HHmm form; for example, 14:05
        ' becomes 1405.
        txtShift.Text = Trim(CommonFunction.GetShift(CInt(Format(Now, "HHmm"))))

        txtNIP.Text = String.Empty
        txtNoRM.Text = String.Empty
        txtNama.Text = String.Empty
        txtAlamat.Text = String.Empty
        txtTglLahir.Text = String.Empty
        txtUmurTahun.Text = "0"
        txtUmurBulan.Text = "0"
        txtUmurHari.Text = "0"
        ddlTipePenjualanResep.SelectedIndex = 0

        Dim oSetVar As New SetVar
        ' The selected patient type picks the panels. The kdjualbebas code shows the employee
        ' panel, the institution code shows the institution panel and points the validator at the
        ' institution code box, and any other type hides both panels and detaches the validator.
        If ddlJenisPasien.SelectedItem.Value = oSetVar.GetValue("kdjualbebas", "FM_").Trim Then
            CommonFunction.ShowPanel(pnlKaryawan, True)
            CommonFunction.ShowPanel(pnlInstansi, False)
            chkDiskon.Checked = False
            ' chkDiskon was set to False just above, so this branch always hides the discount
            ' label and list.
            If chkDiskon.Checked Then
                lblDiskon.Visible = True
                ddlJenisDiskon.Visible = True
            Else
                lblDiskon.Visible = False
                ddlJenisDiskon.Visible = False
            End If
        ElseIf ddlJenisPasien.SelectedItem.Value = GetSettingParameter("kdpasieninstansi", HisConfiguration.AppId) Then
            CommonFunction.ShowPanel(pnlKaryawan, False)
            CommonFunction.ShowPanel(pnlInstansi, True)
            rfvInstansi.ControlToValidate = "txtKodeInstansi"
            If chkDiskon.Checked Then
                lblDiskon.Visible = True
                ddlJenisDiskon.Visible = True
            Else
                lblDiskon.Visible = False
                ddlJenisDiskon.Visible = False
            End If
        Else
            CommonFunction.ShowPanel(pnlKaryawan, False)
            CommonFunction.ShowPanel(pnlInstansi, False)
            rfvInstansi.ControlToValidate = ""
            chkDiskon.Checked = False
        End If
        txtKodeInstansi.Text = String.Empty
        lblNamaInstansi.Text = String.Empty
        txtKeterangan.Text = String.Empty

        chkObatBebas.Enabled = True
        ' The free-medicine box defaults to checked only when the rspbbsob setting equals "1". Its
        ' handler is then called directly, with Nothing for both arguments, so its layout changes
        ' apply at once.
        chkObatBebas.Checked = (GetSettingParameter("rspbbsob", HisConfiguration.AppId) = "1")
        chkObatBebas_CheckedChanged(Nothing, Nothing)
        chkPPn.Checked = True
        chkPosting.Checked = False
        chkDiskon.Enabled = True
        lblTotal.Text = "0.00"
        lblTotalSelisih.Text = "0.00"
        lblPPn.Text = "0.00"
        txtHdDiskonRp.Text = "0.00"
        txtHdDiskonPc.Text = "0.00"
        lblKetPPn.Text = GetSettingParameter("ppnjual", HisConfiguration.AppId)

        ' This call must come after chkDiskon and chkPosting are set, because clearAddNewRow reads
        ' both. Since chkPosting is False here, the add-row button ends up enabled.
        clearAddNewRow()
        UpdateViewGridResep()
        setToolbarVisibleButton()
        gridResep.Columns(0).Visible = True
        gridResep.Columns(1).Visible = True
        CommonFunction.ShowPanel(pnlposting, False)

        ' The user named in the prcctrusr setting (compared without regard to case) may always
        ' edit price and difference. Other users may edit the price only when rubahharga is "1",
        ' and the difference box then follows the price box.
        If UCase(Trim(LoggedOnUserID)) = UCase(GetSettingParameter("prcctrusr", HisConfiguration.AppId)) Then
            AddNewRow_txtHarga.ReadOnly = False
            AddNewRow_txtSelisih.ReadOnly = False
        Else
            If GetSettingParameter("rubahharga", HisConfiguration.AppId) = "1" Then
                AddNewRow_txtHarga.ReadOnly = False
            Else
                AddNewRow_txtHarga.ReadOnly = True
            End If
            AddNewRow_txtSelisih.ReadOnly = AddNewRow_txtHarga.ReadOnly
        End If

        ' Recalculate is disabled and the pay button's click script is removed until the record is
        ' posted; _initToolbarAfterPosting restores both.
        btnReCalculate.Enabled = False
        btnBayar.Attributes.Remove("OnClick")

        AddNewRow_ddlKodeKemasanR.Enabled = True

        AddNewRow_txtJumlahO.ReadOnly = False
        AddNewRow_ddlKodeKemasanO.Enabled = True

        ' Runs the prescription-type handler so that the layout matching the selected type is
        ' applied after the reset.
        ddlJenisResep_SelectedIndexChanged(Nothing, Nothing)
        AddNewRow_txtAturanPakaiLain.Text = String.Empty
    End Sub

    Private Sub clearAddNewRow()
        txtCounter.Text = String.Empty
        ddlLokasi.Enabled = True
        ' The fee list is refilled first, so the fee label is computed from the fresh default
        ' selection.
        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, GetSettingParameter("flduangr", HisConfiguration.AppId), False)
        AddNewRow_lblUangR.Text = CommonFunction.GetUangRBbs(AddNewRow_ddlUangR)
        chkR.Checked = True
        CommonFunction.ShowPanel(PanelPilihResep, False)
        CommonFunction.ShowPanel(PanelSubsObat, False)

        CommonFunction.ShowPanel(pnlUangR, True)
        CommonFunction.ShowPanel(pnlJmlKemasR, True)
        CommonFunction.ShowPanel(pnlJmlKemasO, True)
        ddlR.Items.Clear()

        AddNewRow_txtKodeBarang.Enabled = True
        AddNewRow_txtKodeBarang.Text = String.Empty
        AddNewRow_txtSubsBarang.Text = String.Empty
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
        AddNewRow_Satuan_code.Text = String.Empty
        AddNewRow_txtJumlahR.Text = "0.00"
        lblErrorJmlR.Text = String.Empty
        CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
        AddNewRow_lblNamaKemasanR.Text = String.Empty
        AddNewRow_lblHargaKemasanR.Text = "0.00"
        AddNewRow_txtJumlahO.Text = "1.00"
        CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)

        CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, GetSettingParameter("embalace", HisConfiguration.AppId))
        AddNewRow_lblNamaKemasanO.Text = String.Empty
        lblLabel.Text = String.Empty
        AddNewRow_lblHargaKemasanO.Text = "0.00"
        AddNewRow_Hasil.Text = "0.00"
        AddNewRow_QtyStock.Text = "0.00"
        AddNewRow_txtAturanPakai.ReadOnly = False
        AddNewRow_txtAturanPakai.Text = String.Empty
        AddNewRow_lblAturanPakai.Text = String.Empty
        lblError.Text = String.Empty
        AddNewRow_TglExpired.Text = String.Empty

        ' With a discount active, the item discount comes from _opentipediskon. Otherwise it is
        ' reset to zero and left editable.
        If chkDiskon.Checked Then
            _opentipediskon()
        Else
            AddNewRow_txtDiskon.Text = "0.00"
            AddNewRow_txtDiskon.ReadOnly = False
        End If

        AddNewRow_txtHarga.Text = "0.00"
        AddNewRow_txtSelisih.Text = "0.00"
        AddNewRow_chkCito.Checked = False
        AddNewRow_txtTotal.Text = "0.00"
        AddNewRow_txtQtyDitagih.Text = "0.00"
        AddNewRow_txtHpr.Text = "0.00"
        AddNewRow_txtHargaDsr.Text = "0.00"
        AddNewRow_txtMarkUp.Text = "0.00"
        AddNewRow_txtCoverage.Text = "0.00"

        ' Items can be added only while the receipt is not posted.
        If chkPosting.Checked Then
            btnAddNewRow.Enabled = False
        Else
            btnAddNewRow.Enabled = True
        End If
        ddlJenisPasien.Enabled = True
        ddlJenisDiskon.Enabled = True

        AddNewRow_ddlKodeKemasanR.Enabled = True

        AddNewRow_txtJumlahO.ReadOnly = False

        AddNewRow_ddlKodeKemasanO.Enabled = True

        AddNewRow_txtAturanPakai.Text = String.Empty
        AddNewRow_lblAturanPakai.Text = String.Empty
        AddNewRow_txtAturanPakaiLain.Text = String.Empty
    End Sub

    Private Sub GetKeterangan()

        _OpenGudang()
    End Sub

    ''' <summary>
    ''' Line total = pbulat(qty × price × (1 − disc/100), 50) + pbulat(qty × difference × (1 −
    ''' disc/100), 50), plus the two packaging prices and the fee. For example, qty 2, price 1000,
    ''' difference 0 and discount 10 gives 1800, which is passed to pbulat with 50 before the
    ''' packaging and fee are added.
    ''' </summary>
    Private Sub hitungTotaldt()
        Dim JmlKemasanR, HargaKemasanR, HargaKemasanO As Double
        Dim UangR As Double
        Dim Harga, Total As Double
        Dim Selisih As Decimal
        Dim Diskon As Double

        ' CDbl and CDec read the boxes as text. clearAddNewRow starts each of them at "0.00", so
        ' blank values do not reach these conversions after a reset.
        JmlKemasanR = CDbl(AddNewRow_Hasil.Text)
        Harga = CDbl(AddNewRow_txtHarga.Text)
        Selisih = CDec(AddNewRow_txtSelisih.Text)

        Diskon = CDbl(AddNewRow_txtDiskon.Text)
        HargaKemasanR = CDbl(AddNewRow_lblHargaKemasanR.Text)
        HargaKemasanO = CDbl(AddNewRow_lblHargaKemasanO.Text)
        ' The fee depends on the institution code. It is fetched once for the label and once again
        ' for the sum.
        AddNewRow_lblUangR.Text = CommonFunction.GetUangR(AddNewRow_ddlUangR, txtKodeInstansi.Text)
        UangR = CommonFunction.GetUangR(AddNewRow_ddlUangR, txtKodeInstansi.Text)

        Total = CommonFunction.pbulat(JmlKemasanR * Harga * (1 - Diskon / 100), 50) + CommonFunction.pbulat(JmlKemasanR * System.Convert.ToDouble(Selisih) * (1 - Diskon / 100), 50)
        Total = Total + HargaKemasanR + HargaKemasanO + UangR
        AddNewRow_txtTotal.Text = Format(Total, "#,##0.00")

    End Sub

    Private Sub hitungTotal()

    End Sub

    ''' <summary>
    ''' Returns True when the institution exists and its Jaminobat flag is set, or when a
    ''' CoverageObat row exists for that institution and item. When the institution is not found,
    ''' nothing is assigned, so the function returns the default False.
    ''' </summary>
    Private Function Jamin(ByVal kdInstansi As String, ByVal kdBarang As String) As Boolean
        Dim oInstansi As New DRAVANIX.BussinessRules.Instansi
        With oInstansi
            .Kdinstansi = Trim(kdInstansi)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If .Jaminobat.Value Then
                    Jamin = True
                Else
                    Dim oCoveredObat As New DRAVANIX.BussinessRules.CoverageObat
                    With oCoveredObat
                        .KdInstansi = Trim(kdInstansi)
                        .KdBarang = Trim(kdBarang)
                        If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            Jamin = True
                        Else
                            Jamin = False
                        End If
                    End With
                    oCoveredObat.Dispose()
                    oCoveredObat = Nothing
                End If
                oInstansi.Dispose()
                oInstansi = Nothing
            Else
                oInstansi.Dispose()
                oInstansi = Nothing
            End If
        End With
    End Function

    ''' <summary>
    ''' A line counts as compounded when its compound quantity is above zero or chkR is unchecked.
    ''' For example, a quantity of 0 with chkR checked gives False.
    ''' </summary>
    Private Function CekRacikan() As Boolean
        Dim JmlR As Double
        Dim ResepR As Boolean

        JmlR = CDbl(AddNewRow_txtJumlahR.Text)
        ResepR = chkR.Checked

        Dim IsRacikan As Boolean = False
        If JmlR > 0 Or ResepR = False Then
            IsRacikan = True
        Else
            IsRacikan = False
        End If

        Return IsRacikan
    End Function

    Private Sub updateUmur()
        Dim TglAwal As DateTime
        Dim Year, Month, Day As Integer

        TglAwal = CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy")
        ' Age is worked out by subtracting year, month and day separately and then borrowing.
        Year = DateAndTime.Year(Now) - DateAndTime.Year(TglAwal)
        Month = DateAndTime.Month(Now) - DateAndTime.Month(TglAwal)
        Day = DateAndTime.Day(Now) - DateAndTime.Day(TglAwal)

        If Day < 0 Then
            ' Now minus today's day number lands on the last day of the previous month, and that
            ' day number is the length of the previous month. For example, birth 20-03-2000 and
            ' today 05-06-2024 give a day of −15; adding May's 31 gives 16 and the month drops
            ' from 3 to 2.
            Day += DateAndTime.Day(DateTime.FromOADate(Now.ToOADate() - DateAndTime.Day(DateTime.Now)))
            Month -= 1
        End If
        ' A negative month borrows a year; for example, −2 becomes 10 and the year drops by one.
        If Month < 0 Then
            Month += 12
            Year -= 1
        End If
        '---update-----
        txtUmurTahun.Text = Convert.ToString(Year)
        txtUmurBulan.Text = Convert.ToString(Month)
        txtUmurHari.Text = Convert.ToString(Day)

    End Sub

    ''' <summary>
    ''' Reads the stored header for the receipt number. When no row is found it returns False, so a
    ''' new, unsaved receipt counts as not posted.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim oPenjualanResep As New BussinessRules.resepBebasHd
        With oPenjualanResep
            .Noresep = txtNoResep.Text.Trim
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                IsPosting = .Posting.Value
            Else
                IsPosting = False
            End If
        End With
        oPenjualanResep.Dispose()
        oPenjualanResep = Nothing
    End Function

    Private Sub _initToolbarAfterPosting()
        btnReCalculate.Enabled = False
        chkObatBebas.Enabled = False
        chkDiskon.Enabled = False
        ' The pay button opens the payment window with the receipt, sale type, name, patient type
        ' and institution code, each URL-encoded. Setting returnValue to false cancels the
        ' button's own postback.
        btnBayar.Attributes("OnClick") = "javascript:hwnd=window.open('" & UrlBase & "/byrBebas2.aspx?i=" & Server.UrlEncode(Trim(txtNoResep.Text)) & "&jnjual=" & _
                                    Server.UrlEncode(Trim(ddlJenisPenjualan.SelectedItem.Value)) & "&nama=" & Server.UrlEncode(Trim(txtNama.Text)) & "&jnpasien=" & Server.UrlEncode(Trim(ddlJenisPasien.SelectedItem.Value)) & _
                                    "&kdinstansi=" & Server.UrlEncode(Trim(txtKodeInstansi.Text)) & "','_byrBebas', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();" _
                                    & "window.event.returnValue=false;"

        ' Unposting must first pass a client-side confirmation dialog.
        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")
        btnAddNewRow.Enabled = False

        ' Hides the first two grid columns and shows the posting panel, so posted lines cannot be
        ' edited from the grid.
        gridResep.Columns(0).Visible = False
        gridResep.Columns(1).Visible = False
        CommonFunction.ShowPanel(pnlposting, True)
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub

    Private Sub _OpenPasien()
        Dim oPasien As New BussinessRules.Pasien
        With oPasien
            .Norm = txtNoRM.Text.Trim
            ' On a match, the patient's name, address, birth date, age and sex are filled in, and
            ' the doctor is loaded.
            If .SelectOneWithLastVisitToRJ.Rows.Count > 0 Then
                ' The displayed name is Nama and Marga joined by one space.
                txtNama.Text = oPasien.Nama.Value.Trim + " " + oPasien.Marga.Value.Trim
                txtAlamat.Text = UCase(oPasien.jalan.Value.Trim)
                txtTglLahir.Text = Format(oPasien.TglLahir.Value.Date(), "dd-MM-yyyy")
                txtUmurTahun.Text = Convert.ToString(oPasien.UmurTahun)
                txtUmurBulan.Text = Convert.ToString(oPasien.UmurBulan)
                txtUmurHari.Text = Convert.ToString(oPasien.UmurHari)
                CommonFunction.SelectListItem(ddlKdSeks, Trim(oPasien.kdseks.Value))
                _OpenDokter()
            Else
                ' On a miss, even the typed record number is cleared, along with the doctor
                ' fields, so no partial patient data stays on screen.
                txtNama.Text = String.Empty
                txtNoRM.Text = String.Empty
                txtAlamat.Text = String.Empty
                txtTglLahir.Text = String.Empty
                txtUmurTahun.Text = "0"
                txtUmurBulan.Text = "0"
                txtUmurHari.Text = "0"
                ddlKdSeks.SelectedIndex = 0
                txtKodeDokter.Text = String.Empty
                lblNamaDokter.Text = String.Empty

            End If
        End With
        oPasien.Dispose()
        oPasien = Nothing
    End Sub


    Private Sub GetEtiketList()
        Dim oStd As New BussinessRules.stdfield
        With rdbEtiket
            ' Each radio item shows the keterangan column and carries nmkduser as its value.
            .DataTextField = "keterangan"
            .DataValueField = "nmkduser"
            .DataSource = oStd.GetPrinterEtiketList
            .DataBind()
        End With
        oStd.Dispose()
        oStd = Nothing
    End Sub

End Class
End Namespace
