' Runs the inpatient prescription-sale screen: its payer and dropdown handling, the toolbar,
' lookups by voucher number, the reset of the header and entry row, and the order/worklist
' prescription text. ReadQueryString loads the page-level fields (_noreg, _App and others), and
' prepareScreen then builds a blank transaction by calling initField, clearAddNewRow,
' UpdateViewGridResep and setToolbarVisibleButton in that order. The txtNoResep and
' txtNoBuktiResep boxes are the shared keys: the open routines fill them, and IsPosting reads
' them. Every approve, delete and save click re-checks IsPosting, so a posted prescription is
' never passed to _save or _deleteNoResep.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data.SqlClient
Imports System.Data
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
    Partial Class resepri
        Inherits PageBase

#Region " DropDownList Events "

        Private Sub ddlJenisPasien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisPasien.SelectedIndexChanged

            ' The company panel and its required-field check apply only when the chosen payer type
            ' equals the configured company payer code. The validator targets lblKodePerusahaan,
            ' so with a company payer the page cannot validate until a company has been picked.
            If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                CommonFunction.ShowPanel(pnlInstansi, True)
                rfvInstansi.ControlToValidate = "lblKodePerusahaan"
            Else
                CommonFunction.ShowPanel(pnlInstansi, False)
                rfvInstansi.ControlToValidate = ""
            End If

            ' Runs on every payer change, whichever branch was taken, so a company chosen under an
            ' earlier payer type never stays attached to the new one.
            lblKodePerusahaan.Text = String.Empty
            lblPerusahaan.Text = String.Empty

        End Sub

#End Region

#Region " Private Sub and Function "
        ''' <summary>
        ''' Fills the prescription keys from a voucher number. The inpatient voucher is tried first,
        ''' and the medical-support voucher only if that finds nothing. The box for the matching
        ''' kind is shown, and the box for the other kind is cleared.
        ''' </summary>
        Private Sub _OpenNobukti()
            Dim oHeader As New ResepRiHd
            With oHeader
                .NoBuktiRI = txtNoBuktiRi.Text.Trim
                ' An inpatient match always wins. The support voucher in txtNoBuktiMD is then
                ' discarded even if it would also have matched.
                If .SelectOne_ByNobuktiRi.Rows.Count > 0 Then
                    txtNoResep.Text = .Noresep.Value.Trim
                    txtNoBuktiResep.Text = .Nomorfm.Value.Trim
                    txtNoBuktiRi.Visible = True
                    txtNoBuktiMD.Visible = False
                    txtNoBuktiMD.Text = String.Empty
                    CommonFunction.ShowPanel(pnlPMedis, False)
                    ' _Open is called only after txtNoResep and txtNoBuktiResep are set, and
                    ' IsPosting reads those same boxes to decide whether the posting panel shows.
                    _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                    If IsPosting() Then
                        CommonFunction.ShowPanel(pnlposting, True)
                    Else
                        CommonFunction.ShowPanel(pnlposting, False)
                    End If
                Else
                    .NoBuktiMD = txtNoBuktiMD.Text.Trim
                    If .SelectOneByNobuktiMD.Rows.Count > 0 Then
                        txtNoResep.Text = .Noresep.Value.Trim
                        txtNoBuktiResep.Text = .Nomorfm.Value.Trim
                        txtNoBuktiRi.Visible = False
                        txtNoBuktiRi.Text = String.Empty
                        txtNoBuktiMD.Visible = True
                        CommonFunction.ShowPanel(pnlPMedis, True)
                        _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                        If IsPosting() Then
                            CommonFunction.ShowPanel(pnlposting, True)
                        Else
                            CommonFunction.ShowPanel(pnlposting, False)
                        End If
                    Else
                        ' With no match of either kind, both prescription keys are blanked, so a
                        ' later IsPosting finds no rows and returns False.
                        txtNoBuktiMD.Visible = False
                        txtNoBuktiMD.Text = String.Empty
                        CommonFunction.ShowPanel(pnlPMedis, False)
                        txtNoResep.Text = String.Empty
                        txtNoBuktiResep.Text = String.Empty
                    End If
                End If
            End With
            oHeader.Dispose()
            oHeader = Nothing
            ' The grid is refreshed on every path, including the no-match path, so it always
            ' reflects the keys as they now stand.
            UpdateViewGridResep()
        End Sub

        ''' <summary>
        ''' Unlike _OpenNobukti there is no fallback: _App alone chooses the inpatient or the
        ''' support lookup. It returns False, leaving the form untouched, when the chosen lookup
        ''' finds no row.
        ''' </summary>
        Private Function OpenByNobukti() As Boolean
            Dim oHeader As New ResepRiHd
            Try
            With oHeader
                If _App = "RI" Then
                    .NoBuktiRI = txtNoBuktiRi.Text.Trim
                    If .SelectOneByNobuktiRI.Rows.Count > 0 Then
                        txtNoBuktiRi.Visible = True
                        txtNoBuktiMD.Visible = False
                        txtNoBuktiMD.Text = String.Empty
                        ' Reset to the first entry because an inpatient voucher has no support
                        ' unit, and the support panel is hidden below.
                        ddlPMedis.SelectedIndex = 0
                        lblNoBuktiRi.Text = "No. Bukti Rawat Inap"
                        txtNoReg.Text = .Noreg.Value.Trim
                        CommonFunction.ShowPanel(pnlPMedis, False)
                    Else
                        Return False
                    End If
                Else
                    .NoBuktiMD = txtNoBuktiMD.Text.Trim
                    If .SelectOneByNobuktiMD.Rows.Count > 0 Then
                        txtNoBuktiRi.Visible = False
                        txtNoBuktiRi.Text = String.Empty
                        txtNoBuktiMD.Visible = True
                        lblNoBuktiRi.Text = "No. Bukti Penunjang Medis"
                        txtNoReg.Text = .Noreg.Value.Trim
                        txtKodeDokter.Text = .Dokter.Value.Trim
                        ' Only support vouchers carry a doctor and a support unit. Both are copied
                        ' from the record, and the unit is selected in ddlPMedis.
                        CommonFunction.ShowPanel(pnlPMedis, True)
                        CommonFunction.SelectListItem(ddlPMedis, .KdPMedis.Value.Trim)
                    Else
                        Return False
                    End If
                End If
            End With
            Finally
                ' Finally also runs on the early Return False paths, so the header object is
                ' disposed whatever the outcome.
                oHeader.Dispose()
                oHeader = Nothing
            End Try
            ' Reached only when the selected lookup returned at least one row.
            Return True
        End Function

        ''' <summary>
        ''' Print and void are always hidden. Approve, save, delete, add-row and pay follow the
        ''' user's edit right on MODULE_ID, so a read-only user can only navigate.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            Dim oSetvar As New SetVar
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidDelete) = AllowEdit(MODULE_ID.Trim)
            End With
            btnBayar.Enabled = AllowEdit(MODULE_ID)
            btnAddNewRow.Enabled = AllowEdit(MODULE_ID)
        End Sub

#End Region

#Region " CommandButton Events "

        ''' <summary>
        ''' Dispatches toolbar clicks. Approve, delete and save each call IsPosting first, so the
        ''' check uses whatever keys are loaded at the moment of the click.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidApprove
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Resep ini sudah Approved, Data tidak bisa diposting lagi.")
                        ' An already-approved prescription is not saved again. The toolbar is put
                        ' back into its post-approval state instead.
                        _initToolbarAfterPosting()
                    Else
                        ' The _post flag is set before the call and passed as the first argument
                        ' of _save, which is the only difference from a plain save.
                        _post = True
                        _save(_post, False, False, False)
                    End If

                Case CSSToolbarItem.tidVoid
                    _Void()

                Case CSSToolbarItem.tidDelete
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Resep ini sudah Approved; Data tidak bisa dihapus.")
                        _initToolbarAfterPosting()
                    Else
                        _deleteNoResep()
                        ' After a delete, the form is reset to a fresh transaction, so the removed
                        ' keys are not left on screen.
                        prepareScreen()
                    End If

                Case CSSToolbarItem.tidNew
                    ' Both new and navigation hide the add-row panel, so a half-entered item line
                    ' is not carried onto another record.
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    prepareScreen()

                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.NextRecord, "", False)
                    ' After moving, the FM number is reloaded from _OpenNomorfmUtama. The toolbar
                    ' is then re-initialised and the grid refreshed, in that order.
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()

                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.PreviousRecord, "", False)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()

                Case CSSToolbarItem.tidSave
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        ' A posted transaction is reloaded from storage rather than saved, which
                        ' discards the on-screen edits.
                        _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                    Else
                        _save(False, False, False, False)
                    End If

            End Select
        End Sub

#End Region



#Region " Load Property Lookup "

        ''' <summary>
        ''' Looks up the "SATUAN" standard field for the given user code. It writes the stored code
        ''' into AddNewRow_Satuan_code and returns the display name. Finally disposes the lookup
        ''' object after the return value has been taken.
        ''' </summary>
        Private Function GetSatuanFromSTDFIELDDT(ByVal kdUser As SqlTypes.SqlString) As String
            Dim oStdFieldDt As New DRAVANIX.BussinessRules.StdfieldDT
            Try

            'KdSatuan e.g: TABLET
            With oStdFieldDt
                .KdField = "SATUAN"
                .KdUser = kdUser
                .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
                Return .NmKdUser.Value.Trim
            End With
            Finally
                oStdFieldDt.Dispose()
                oStdFieldDt = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Works the same way for the "SATKADAR" field. It writes to the same AddNewRow_Satuan_code
        ''' control, so whichever of the two lookups runs last decides that control's value.
        ''' </summary>
        Private Function GetSatKadarFromSTDFIELDDT(ByVal kdUser As SqlTypes.SqlString) As String
            Dim oStdFieldDt As New DRAVANIX.BussinessRules.StdfieldDT
            Try

            'KdSatuan e.g: mg, mg/ml, Kapsul
            With oStdFieldDt
                .KdField = "SATKADAR"
                .KdUser = kdUser
                .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
                Return .NmKdUser.Value.Trim
            End With
            Finally
                oStdFieldDt.Dispose()
                oStdFieldDt = Nothing
            End Try
        End Function

#End Region

#Region " QueryString Input "

        ''' <summary>
        ''' Copies six query-string values, upper-cased, into page fields. Only the registration
        ''' number nr decides the result. For example, nr=" " trims to length 0 and gives False,
        ''' while nr="abc" gives True.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            _noreg = Request.QueryString("nr").ToUpper
            _nobuktiri = Request.QueryString("nb").ToUpper
            _nojo = Request.QueryString("no").ToUpper
            _noresep = Request.QueryString("nt").ToUpper
            _kdlayan = Request.QueryString("kl").ToUpper
            _App = Request.QueryString("app").ToUpper

            If Len(Trim(_noreg)) > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region " Private Sub "
        ''' <summary>
        ''' Rebuilds the payment-location, sale-type, payer-type and prescription-type dropdowns.
        ''' The sale-type list and its default come from application settings.
        ''' </summary>
        Private Sub initField()

            ddlLokPemb.Items.Clear()
            ' The payment location has just two fixed choices, with values "0" and "1".
            ddlLokPemb.Items.Add(New System.Web.UI.WebControls.ListItem("RAWAT INAP", "0"))
            ddlLokPemb.Items.Add(New System.Web.UI.WebControls.ListItem("FARMASI", "1"))


            CommonFunction.SetDropDownLisToStdData(ddlJenisPenjualan, DRAVANIX.Common.Methods.GetSettingParameter("fldjnjual", HisConfiguration.AppId), False)
            CommonFunction.SelectListItem(ddlJenisPenjualan, DRAVANIX.Common.Methods.GetSettingParameter("jnjualri", HisConfiguration.AppId))

            CommonFunction.SetDropDownLisToStdData(ddlJenisPasien, DRAVANIX.Common.Methods.GetSettingParameter("fldjnpsnrs", HisConfiguration.AppId), False)

            CommonFunction.SetDropDownLisToStdData(ddlTipePenjualanResep, "TipeResep", True)

            'Start Validating Panel Perusahaan
            'Error Alert Setiap Click Button Baru ini Hilang
            'Jangan dihapus
            If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                CommonFunction.ShowPanel(pnlInstansi, True)
            Else
                CommonFunction.ShowPanel(pnlInstansi, False)
            End If
            'End Validating Panel Perusahaan

            LoadPMedis()
        End Sub

        ''' <summary>
        ''' Resets the header to a new transaction stamped with the current date, time and shift. It
        ''' then rebuilds the dropdowns, the entry row, the grid and the toolbar for it.
        ''' </summary>
        Private Sub prepareScreen()
            txtNoResep.Text = String.Empty
            txtNoBuktiResep.Text = String.Empty
            txtTanggal.Text = Format(Now, "dd-MM-yyyy")
            txtJam.Text = Format(Now, "HH:mm")
            ' The shift is taken from the time as a four-digit number. For example, 14:05 formats
            ' as "1405" and is passed as 1405.
            txtShift.Text = Trim(CommonFunction.GetShift(CInt(Format(Now, "HHmm"))))
            ' The warehouse falls back to the "gdri" setting only when no warehouse code is held
            ' yet. Otherwise the current _kdgudang is kept.
            If _kdgudang.Trim.Length = 0 Then
                _kdgudang = DRAVANIX.Common.Methods.GetSettingParameter("gdri", HisConfiguration.AppId)
            End If
            txtKodeGudang.Text = Trim(_kdgudang)

            Call _OpenGudang()

            '=> Get Default Dokter
            txtKodeDokter.Text = DRAVANIX.Common.Methods.GetSettingParameter("dokterfm", HisConfiguration.AppId)

            ' The default doctor code from "dokterfm" is written first, so _OpenDokter resolves
            ' that code.
            Call _OpenDokter()

            _OpenRegistrasiRI()

            chkPPn.Checked = True
            chkResepTunai.Checked = False
            chkPosting.Checked = False
            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"
            lblPPn.Text = "0.00"
            txtHdDiskonRp.Text = "0.00"
            txtHdDiskonPc.Text = "0.00"
            txtCatatanklinis.Text = String.Empty

            lblKetPPn.Text = DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)

            ' initField comes before clearAddNewRow. clearAddNewRow builds its location list from
            ' txtKodeGudang, which was set above.
            Call initField()
            clearAddNewRow()
            UpdateViewGridResep()
            setToolbarVisibleButton()
            gridResep.Columns(0).Visible = True
            gridResep.Columns(1).Visible = True
            CommonFunction.ShowPanel(pnlposting, False)

            Call HidePanel()

            ' The designated price-control user from "prcctrusr", compared case-insensitively, can
            ' always edit price and difference. Everyone else can edit them only when "rubahharga"
            ' is "1", and the difference box always follows the price box.
            If UCase(Trim(LoggedOnUserID)) = UCase(DRAVANIX.Common.Methods.GetSettingParameter("prcctrusr", HisConfiguration.AppId)) Then
                AddNewRow_txtHarga.ReadOnly = False
                AddNewRow_txtSelisih.ReadOnly = False
            Else
                AddNewRow_txtHarga.ReadOnly = (DRAVANIX.Common.Methods.GetSettingParameter("rubahharga", HisConfiguration.AppId) <> "1")
                AddNewRow_txtSelisih.ReadOnly = AddNewRow_txtHarga.ReadOnly
            End If
            btnReCalculate.Enabled = False

            '====== Khusus RI ===================='
            btnBayar.Attributes.Remove("OnClick") 'remove onclick javascript

            AddNewRow_ddlKodeKemasanR.Enabled = True
            AddNewRow_txtJumlahO.ReadOnly = False
            AddNewRow_ddlKodeKemasanO.Enabled = True


            chkdiskon.Checked = False

            '------khusus RI------"
            Me.PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            ' The banner needs the registration and job-order numbers before
            ' GetPatientBannerInformation is called, and it is always queried under the "RI_"
            ' application id.
            Me.PatientBanner.AppID = "RI_"
            Me.PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            Me.PatientBanner.GetPatientBannerInformation()
        End Sub

        ''' <summary>
        ''' Returns the item-entry row to its defaults. Quantities are zero, the outer-package
        ''' quantity is 1, compounding is checked and the default packaging is selected. The add
        ''' button is enabled unless the transaction is posted.
        ''' </summary>
        Private Sub clearAddNewRow()
            txtCounter.Text = String.Empty

            ddlLokasi.Enabled = True
            ddlLokasi.Items.Clear()
            ' The location list depends on txtKodeGudang, so the warehouse must be set before this
            ' runs.
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            CommonFunction.SelectListItem(ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("gdri", HisConfiguration.AppId))

            CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, DRAVANIX.Common.Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)

            ' The fee label is filled from the fee dropdown as soon as that list is rebuilt.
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
            CommonFunction.ShowPanel(PanelSubsObat, False)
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
            ' The outer packaging defaults to the "embalace" setting. The compound packaging list
            ' gets no default selection.
            CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, DRAVANIX.Common.Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
            AddNewRow_lblNamaKemasanO.Text = String.Empty
            AddNewRow_lblHargaKemasanO.Text = "0.00"
            AddNewRow_Hasil.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            AddNewRow_TglExpired.Text = String.Empty
            AddNewRow_txtDiskon.Text = "0.00"
            AddNewRow_txtDiskon.ReadOnly = True
            chkdiskon.Checked = False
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

            ' When _Cekposting is True, no new item lines can be added to the transaction.
            If _Cekposting = True Then
                btnAddNewRow.Enabled = False
            Else
                btnAddNewRow.Enabled = True
            End If

            '====== Khusus RI ===================='
            AddNewRow_ddlKodeKemasanR.Enabled = True
            AddNewRow_txtJumlahO.ReadOnly = False
            AddNewRow_ddlKodeKemasanO.Enabled = True
            lblLabel.Text = String.Empty
            AddNewRow_txtAturanPakaiLain.Text = String.Empty


        End Sub

        Private Sub GetKeterangan()
            Call _OpenGudang()
        End Sub


        ''' <summary>
        ''' Computes the line total. Quantity times price and quantity times difference are each
        ''' discounted by the percent and rounded through pbulat with 50. The packaging prices and
        ''' the fee are then added. For example, quantity 2, price 1000, difference 100 and 10%
        ''' discount pass 1800 and 180 to pbulat.
        ''' </summary>
        Private Sub hitungTotaldt()

            Dim Jml As Double = CType(AddNewRow_Hasil.Text, Double)
            Dim harga As Decimal = CType(AddNewRow_txtHarga.Text, Decimal)
            Dim selisih As Decimal = CType(AddNewRow_txtSelisih.Text, Decimal)
            Dim PDiskon As Double = CType(AddNewRow_txtDiskon.Text, Double)
            Dim hRkem As Double = CType(AddNewRow_lblHargaKemasanR.Text, Double)
            Dim hOkem As Double = CType(AddNewRow_lblHargaKemasanO.Text, Double)
            ' The fee depends on both the selected fee item and the company code, so a company
            ' payer can change it.
            Dim uang As Double = (CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text))
            Dim total As Double
            total = CommonFunction.pbulat(Jml * harga * (1 - (PDiskon / 100)), 50) + CommonFunction.pbulat(Jml * selisih * (1 - (PDiskon / 100)), 50)
            total = total + hRkem + hOkem + uang

            AddNewRow_txtTotal.Text = Format(total, "#,##0.00")
            ' The label shows the same fee that went into the total, so the two stay consistent.
            AddNewRow_lblUangR.Text = uang

        End Sub

        Private Sub hitungTotal()
        End Sub

        ''' <summary>
        ''' True when the line is not compounded, or when it is compounded with a quantity above
        ''' zero. For example, chkR checked with quantity 0.00 gives False.
        ''' </summary>
        Private Function CekRacikan() As Boolean
            Dim JmlRacikan As Double = AddNewRow_txtJumlahR.Text
            Dim StatusRacik As Boolean = chkR.Checked
            Dim x As Boolean = False
            If JmlRacikan > 0 Or Not StatusRacik Then
                x = True
            Else
                x = False
            End If
            CekRacikan = x
        End Function

        Private Sub HidePanel()
        End Sub

        ''' <summary>
        ''' Reports whether the detail rows for the current prescription and FM numbers are posted,
        ''' reading the Posting value the lookup loads. With no matching rows, or blank keys, it
        ''' returns False.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim resepridt As New ResepRiDt
            Dim posted As Boolean
            With resepridt
                .Noresep = txtNoResep.Text.Trim
                .Nomorfm = txtNoBuktiResep.Text.Trim
                If .SelectByNoResepNomorFM.Rows.Count > 0 Then
                    posted = .Posting.Value
                Else
                    posted = False
                End If
            End With
            resepridt.Dispose()
            resepridt = Nothing
            Return posted
        End Function

        Private Sub LoadPMedis()
            CommonFunction.SetDropDownLisToPMedis(ddlPMedis, True)
        End Sub
#End Region

#Region " PRINT SUB FUNCTION "
        ''' <summary>
        ''' Binds the label-printer choices: "keterangan" is shown to the user, and "nmkduser" is
        ''' the value.
        ''' </summary>
        Private Sub GetEtiketList()
            Dim oStdField As New DRAVANIX.BussinessRules.stdfield
            With oStdField
                rdbEtiket.DataTextField = "keterangan"
                rdbEtiket.DataValueField = "nmkduser"
                rdbEtiket.DataSource = .GetPrinterEtiketList
                rdbEtiket.DataBind()
            End With
            oStdField.Dispose()
            oStdField = Nothing
        End Sub

#End Region


        ''' <summary>
        ''' Fills the clinical notes, prescription type and prescription text. When the
        ''' "IsOrderBecomeWorkList" setting under "RS_" is true they come from the worklist, matched
        ''' by job order and service code. Otherwise only the prescription text is read, from the FM
        ''' transaction for the registration and inpatient voucher.
        ''' </summary>
        Private Sub OpenResep()
            Dim ReportVariables As New SetVar
            If CBool(ReportVariables.GetValue("IsOrderBecomeWorkList", "RS_")) Then
                Dim selectedWorkList As New BussinessRules.WorkList
                With selectedWorkList
                    .NoJO = txtNoJO.Text.Trim
                    .KdLayan = txtKdLayan.Text.Trim
                    If .SelectOneDT.Rows.Count > 0 Then
                        txtCatatanklinis.Text = .CatatanKlinis.Trim
                        ' The prescription type is changed only when the worklist holds one, so a
                        ' blank value keeps the current selection.
                        If .KdTipeResep.Trim.Length > 0 Then
                            CommonFunction.SelectListItem(ddlTipePenjualanResep, .KdTipeResep.Trim)
                        End If
                        txtResepPasien.Text = .Resep.Trim
                    Else
                        txtCatatanklinis.Text = String.Empty
                        ddlTipePenjualanResep.SelectedIndex = 0
                        txtResepPasien.Text = String.Empty
                    End If
                End With
                selectedWorkList.Dispose()
                selectedWorkList = Nothing
            Else
                Dim dtFM As New dttransaksiFM
                With dtFM
                    .noreg = txtNoReg.Text.Trim
                    ' With no inpatient voucher, nothing is looked up and txtResepPasien keeps its
                    ' existing text.
                    If txtNoBuktiRi.Text.Length > 0 Then
                        .nobukti = txtNoBuktiRi.Text.Trim
                        If .SelectOneRI.Rows.Count > 0 Then
                            txtResepPasien.Text = .Resep.Value.Trim
                        Else
                            txtResepPasien.Text = String.Empty
                        End If
                    End If
                End With
                dtFM.Dispose()
                dtFM = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Sets the validation flag on the worklist entries for the current job order and records
        ''' the logged-on user as the updater.
        ''' </summary>
        Private Sub _updateValidasiWorkList(ByVal Validasi As Boolean)
            Dim workList As New BussinessRules.WorkList
            With workList
                .NoJO = txtNoJO.Text.Trim
                .Validasi = Validasi
                .UsrUpdate = LoggedOnUserID.Trim
                .UpdateValidasiByNoJO()
            End With
            workList.Dispose()
            workList = Nothing
        End Sub

    End Class
End Namespace
