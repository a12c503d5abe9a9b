' Code-behind logic for loading, saving, posting, unposting, voiding and deleting an
' over-the-counter prescription sale, held as a resepBebasHd header record keyed by the
' prescription number in txtNoResep. _save copies the form controls into the header and inserts or
' updates it, can then post it through History, and finally calls _Open to reload the screen from
' the database. _Open fills every control from the stored header and switches the page between
' posted (locked, payment allowed) and unposted (editable) modes. _Void and _deleteNoResep first
' check byrBebas for non-void payments and refuse to continue if any exist. The prescription
' number text box is the shared state that links all these steps.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIXEx.Web.UI
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports System.Data
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
    Partial Public Class resepBebas
        Inherits PageBase

#Region "Open/Save/Delete Data"
        ''' <summary>
        ''' Loads one header record and spreads it over the form. An empty Max means the number is
        ''' read from txtNoResep, so callers that pass nothing reload whatever number is on screen.
        ''' bupdate is accepted but not read here.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "", Optional ByVal bupdate As Boolean = False)
            Dim resepBebas As New resepBebasHd

            With resepBebas
                If Len(Trim(Max)) = 0 Then
                    .Noresep = New SqlString(txtNoResep.Text)
                Else
                    .Noresep = New SqlString(Trim(Max))
                End If

                ' When no row is found, a CurrentRecord lookup resets the screen to a blank entry.
                ' Other navigation statuses return early and leave the form untouched, which also
                ' skips the DataBind and grid refresh at the end.
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    initField()
                    txtNoResep.Text = .Noresep.Value
                    txtShift.Text = .Shift.Value.Trim
                    txtTanggal.Text = Format(.Tglresep.Value.Date, "dd-MM-yyyy")
                    ' Jamresep is stored as four characters without a separator, so "0930" is
                    ' shown as "09:30". _save reverses this by joining the first and last two
                    ' characters.
                    txtJam.Text = Left(.Jamresep.Value, 2) & ":" & Right(.Jamresep.Value, 2)

                    CommonFunction.SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                    CommonFunction.SelectListItem(ddlJenisResep, Trim(.Tiperesep.Value))
                    ' The change handlers are called with Nothing arguments so that controls
                    ' depending on the resep type and relationship are set up just as if the user
                    ' had picked the value.
                    ddlJenisResep_SelectedIndexChanged(Nothing, Nothing)
                    CommonFunction.SelectListItem(ddlHubungan, Trim(.Hubungan.Value))
                    ddlHubungan_SelectedIndexChanged(Nothing, Nothing)
                    CommonFunction.SelectListItem(ddlJenisDiskon, Trim(.JnsDiskon.Value))
                    chkObatBebas.Checked = .ObatBebas.Value
                    CommonFunction.SelectListItem(ddlTipePenjualanResep, Trim(.TipePenjualanResep.Value))

                    If Trim(.JnJual.Value) = DRAVANIX.Common.Methods.GetSettingParameter("jnjualbbs", DRAVANIX.Common.HisConfiguration.AppId) Or Trim(.JnJual.Value) = DRAVANIX.Common.Methods.GetSettingParameter("jnjualbbs", DRAVANIX.Common.HisConfiguration.AppId) Then
                        chkObatBebas_CheckedChanged(Nothing, Nothing)
                    End If

                    chkDiskon.Checked = .Gratis.Value
                    If chkDiskon.Checked Then
                        lblDiskon.Visible = True
                        ddlJenisDiskon.Visible = True
                    Else
                        lblDiskon.Visible = False
                        ddlJenisDiskon.Visible = False
                    End If

                    txtNIP.Text = .Nopegawai.Value.Trim

                    ' The employee panel is shown only when the stored employee number is
                    ' non-empty.
                    If txtNIP.Text = String.Empty Then
                        CommonFunction.ShowPanel(pnlKaryawan, False)
                    Else
                        CommonFunction.ShowPanel(pnlKaryawan, True)
                    End If

                    txtNoRM.Text = .NoRM

                    txtKodeDokter.Text = UCase(.Dokter.Value)

                    ' With a medical record number, patient details and doctor come from
                    ' _OpenPasien. Otherwise the walk-in name, address, birth date, age parts and
                    ' sex stored on the header itself are shown, and the doctor is looked up
                    ' separately.
                    If Len(txtNoRM.Text.Trim()) > 0 Then
                        _OpenPasien()
                    Else
                        txtNama.Text = UCase(.Nama.Value.Trim)
                        txtAlamat.Text = UCase(.Alamat.Value.Trim)
                        txtTglLahir.Text = Format(.Tgllahir.Value.Date, "dd-MM-yyyy")
                        txtUmurTahun.Text = Convert.ToString(.Umurtahun.Value)
                        txtUmurBulan.Text = Convert.ToString(.Umurbulan.Value)
                        txtUmurHari.Text = Convert.ToString(.Umurhari.Value)
                        CommonFunction.SelectListItem(ddlKdSeks, Trim(.Kdseks.Value))
                        txtKodeDokter.Text = UCase(.Dokter.Value.Trim)
                        _OpenDokter()
                    End If

                    txtDokterLuar.Text = UCase(.Dokterluar.Value)
                    txtKodeGudang.Text = .Kdgudang.Value.Trim
                    _OpenGudang()
                    ' ByrFm is matched by absolute value, so a stored -1 and a stored 1 both
                    ' select the list item "1".
                    CommonFunction.SelectListItem(ddlLokPemb, Trim(Math.Abs(CInt(.ByrFm.Value))))
                    txtKeterangan.Text = UCase(Trim(.Keterangan.Value))
                    CommonFunction.SelectListItem(ddlJenisPasien, Trim(.Tipepasien.Value))
                    ' The institution panel is shown, and its required-field validator attached to
                    ' the institution code box, only when the patient type equals the
                    ' "kdpasieninstansi" setting. Clearing ControlToValidate removes that
                    ' requirement for other types.
                    If ddlJenisPasien.SelectedItem.Value = DRAVANIX.Common.Methods.GetSettingParameter("kdpasieninstansi", DRAVANIX.Common.HisConfiguration.AppId) Then
                        CommonFunction.ShowPanel(pnlInstansi, True)
                        rfvInstansi.ControlToValidate = txtKodeInstansi.ID
                    Else
                        CommonFunction.ShowPanel(pnlInstansi, False)
                        rfvInstansi.ControlToValidate = ""
                    End If
                    txtKodeInstansi.Text = .KdInstansi.Value.Trim
                    _OpenInstansi(txtKodeInstansi, lblNamaInstansi)

                    chkPPn.Checked = .PPn.Value
                    ' lblKetPPn shows the tax rate saved with the record (FPPn), not the current
                    ' setting value.
                    lblKetPPn.Text = .FPPn.Value

                    chkPosting.Checked = .Posting.Value
                    ' A posted record is locked against editing: record lookup, recalculation,
                    ' flags, new rows and the grid's first two columns are disabled. Payment and
                    ' unposting become available, and only Void may appear on the toolbar.
                    If chkPosting.Checked Then
                        lbtnNoRM.Attributes.Remove("OnClick")
                        txtNoRM.ReadOnly = True
                        btnReCalculate.Enabled = False
                        chkObatBebas.Enabled = False
                        chkDiskon.Enabled = False
                        btnBayar.Enabled = True
                        ' Opens the payment page in a popup, passing number, sales type, patient
                        ' type, institution and name. The name is URL-encoded, then escaped for
                        ' JavaScript, so quotes in it cannot end the single-quoted script string.
                        btnBayar.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & UrlBase & "/byrBebas2.aspx?i=" & Trim(txtNoResep.Text) & "&jnjual=" & Trim(ddlJenisPenjualan.SelectedItem.Value) & "&nama=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(Trim(txtNama.Text))) & "&jnpasien=" & Trim(ddlJenisPasien.SelectedItem.Value) & "&kdinstansi=" & Trim(txtKodeInstansi.Text) & "','_byrBebas', 'height=550,width=800, status=no,toolbar=no,menubar=yes,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
                        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")
                        btnAddNewRow.Enabled = False
                        gridResep.Columns(0).Visible = False
                        gridResep.Columns(1).Visible = False
                        CommonFunction.ShowPanel(pnlposting, 1)

                        With CSSToolbar
                            .VisibleButton(CSSToolbarItem.tidApprove) = False
                            .VisibleButton(CSSToolbarItem.tidSave) = False
                            .VisibleButton(CSSToolbarItem.tidDelete) = False
                            .VisibleButton(CSSToolbarItem.tidVoid) = AllowEdit(MODULE_ID.Trim)
                        End With

                    Else
                        ' Unposted mode restores editing and replaces the payment and unpost click
                        ' handlers with alerts that cancel the postback. Remove is called before
                        ' Add so that only one OnClick value is left.
                        lbtnNoRM.Attributes.Add("OnClick", "showDialogRekamMedis('" & txtNoRM.ClientID & "');")
                        txtNoRM.ReadOnly = False
                        btnReCalculate.Enabled = True
                        chkObatBebas.Enabled = True
                        chkDiskon.Enabled = True
                        btnBayar.Enabled = False
                        btnBayar.Attributes.Remove("OnClick")
                        btnBayar.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk melakukan pembayaran');return false;")
                        btnUnposting.Attributes.Remove("OnClick")
                        btnUnposting.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk membatalkan posting');return false;")
                        btnAddNewRow.Enabled = True
                        gridResep.Columns(0).Visible = True
                        gridResep.Columns(1).Visible = True
                        CommonFunction.ShowPanel(pnlposting, 0)

                        setToolbarVisibleButton()
                    End If

                Else
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        resepBebas.Dispose()
                        Exit Sub
                    End If
                    AddNewRow()
                    prepareScreen()
                End If
            End With
            resepBebas.Dispose()
            resepBebas = Nothing
            ' DataBind runs after all control values are set, then the detail grid is refreshed
            ' for the loaded number.
            Me.Page.DataBind()

            UpdateViewGridResep()
        End Sub

        ''' <summary>
        ''' An empty number makes this a no-op. Otherwise deletion is refused with an exception
        ''' while any non-void payment exists for the prescription.
        ''' </summary>
        Private Sub _deleteNoResep()
            If Len(txtNoResep.Text.Trim) = 0 Then
            Else
                Dim byrBebas As New byrBebas()
                With byrBebas
                    .Noresep = Trim(txtNoResep.Text)
                    If .SelectNotVoid().Rows.Count > 0 Then
                        byrBebas.Dispose()
                        Throw New Exception("Data tidak boleh dihapus karena sudah ada transaksi pembayaran.")
                    Else
                        ' Detail rows are removed before the header. The screen is cleared only
                        ' when the header Delete reports success.
                        _deleteAllResep()
                        Dim resepBebas As New resepBebasHd
                        With resepBebas
                            .Noresep = Trim(txtNoResep.Text)
                            If .Delete Then
                                prepareScreen()
                            End If
                        End With
                        resepBebas.Dispose()
                        resepBebas = Nothing
                    End If
                End With
                byrBebas.Dispose()
                byrBebas = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Validation failure ends the save silently. The location status check, discount type
        ''' check and user authority check all run before anything is written, so an exception from
        ''' any of them leaves the database unchanged.
        ''' </summary>
        Private Sub _save(Optional ByVal fPosting As Boolean = False, Optional ByVal bbatal As Boolean = False, Optional ByVal bupdate As Boolean = False, Optional ByVal bppn As Boolean = False)
            Me.Page.Validate()
            If Page.IsValid = False Then
                Exit Sub
            End If

            If DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                ' "1012" is passed as the transaction code for the location status check, which
                ' runs only when the "stlokasi" setting is "1".
                Dim kodeTrans As String = "1012"
                CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(kodeTrans))
            End If

            If chkDiskon.Checked And ddlJenisDiskon.SelectedItem.Value.Trim.Length = 0 Then
                Throw New Exception("Maaf, Jenis Diskon belum diisi, penyimpanan tidak bisa dilanjutkan.")
            End If

            CommonFunction.cekUserAuthority(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(LoggedOnUserID))

            Dim prefix As String = ""
            Dim digit As Integer = 1
            Dim r As New SetVar

            Dim prefixRBB As String = r.GetValue("prefixRBB", "FM_").Trim.ToUpper

            Dim resepBebas As New BussinessRules.resepBebasHd
            Dim bfound As Boolean = False
            With resepBebas
                .Noresep = New SqlString(Trim(txtNoResep.Text))
                ' Whether the header already exists decides between Update and Insert below. The
                ' lookup uses the number as typed, so a blank number is looked up before a new one
                ' is generated.
                bfound = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                .Tglresep = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                .Jamresep = New SqlString(Left(txtJam.Text, 2) + Right(txtJam.Text, 2))
                .Shift = New SqlString(Trim(txtShift.Text))

                .ObatBebas = chkObatBebas.Checked
                .Gratis = chkDiskon.Checked
                .Nopegawai = Trim(txtNIP.Text.ToUpper)
                .Hubungan = ddlHubungan.SelectedItem.Value
                .JnsDiskon = ddlJenisDiskon.SelectedItem.Value


                'txtNoRM
                .NoRM = txtNoRM.Text.Trim
                .Nama = UCase(Trim(txtNama.Text.ToUpper))
                .Alamat = UCase(Trim(txtAlamat.Text.ToUpper))
                .Kdseks = UCase(ddlKdSeks.SelectedItem.Value)
                .Tgllahir = CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy")

                ' A blank number gets a new one from GetNewNoResep, written back to txtNoResep.
                ' The number is then already on screen even if the save stops at the payment check
                ' below.
                If Len(Trim(txtNoResep.Text)) = 0 Then
                    .Noresep = .GetNewNoResep()
                    txtNoResep.Text = .Noresep.Value.Trim
                Else
                    .Noresep = New SqlString(Trim(txtNoResep.Text))
                End If


                ' Without a birth date all three age parts are saved as zero. Otherwise each is
                ' parsed from its text box through ProcessNull.GetInt16.
                If Len(txtTglLahir.Text.Trim) = 0 Then
                    .Umurtahun = New SqlInt16(CShort(0))
                    .Umurbulan = New SqlInt16(CShort(0))
                    .Umurhari = New SqlInt16(CShort(0))
                Else
                    .Umurtahun = New SqlInt16(Convert.ToInt16(DRAVANIX.Common.ProcessNull.GetInt16(txtUmurTahun.Text)))
                    .Umurbulan = New SqlInt16(Convert.ToInt16(DRAVANIX.Common.ProcessNull.GetInt16(txtUmurBulan.Text)))
                    .Umurhari = New SqlInt16(Convert.ToInt16(DRAVANIX.Common.ProcessNull.GetInt16(txtUmurHari.Text)))
                End If

                'bdnya
                .Dokter = UCase(Trim(txtKodeDokter.Text.ToUpper))
                .Dokterluar = UCase(Trim(txtDokterLuar.Text.ToUpper))
                .Posting = fPosting
                .Batal = bbatal
                .Lupdate1 = DateTime.Now
                .Updater = LoggedOnUserID


                .Tiperesep = ddlJenisResep.SelectedItem.Value
                .Kdgudang = Trim(txtKodeGudang.Text)
                .KdInstansi = Trim(txtKodeInstansi.Text)
                .ByrFm = CInt(ddlLokPemb.SelectedItem.Value)
                .Keterangan = UCase(Trim(txtKeterangan.Text.ToUpper))

                .Tipepasien = ddlJenisPasien.SelectedItem.Value
                .JnJual = ddlJenisPenjualan.SelectedItem.Value
                .PPn = chkPPn.Checked
                ' The tax rate is read from the "ppnjual" setting on every save, so re-saving an
                ' older record stores the current rate.
                .FPPn = Convert.ToDouble(DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", DRAVANIX.Common.HisConfiguration.AppId))
                .TipePenjualanResep = ddlTipePenjualanResep.SelectedItem.Value
                .selesai = False

                ' A record that already has an approved payment is not written. A message is shown
                ' and the method returns without reloading.
                If resepBebas.IsResepBebasBayar(txtNoResep.Text) Then
                    CommonFunction.MsgBox(Me, "Maaf sudah ada sudah diapprove dan pembayaran")
                    resepBebas.Dispose()
                    Exit Sub
                End If

                If bfound Then
                    .Update()
                Else
                    .Insert()
                End If

                ' Posting happens after the header write. If any item still needs approval, a
                ' message is shown and the method returns without DoPosting or a reload, while the
                ' header written above keeps Posting set from fPosting.
                If fPosting = True Then
                    Dim hist As New History
                    hist.updater = LoggedOnUserID
                    hist.tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    hist.MasukPembayaran = CInt(ddlLokPemb.SelectedItem.Value)
                    hist.nomorRegistrasi = String.Empty

                    If hist.SelectOneNeedApproval(txtNoResep.Text.Trim, "FM").Rows.Count > 0 Then
                        CommonFunction.MsgBox(Me, "Ada Item Obat yang Butuh Approval terlebih dahulu")
                        hist.Dispose()
                        resepBebas.Dispose()
                        Exit Sub
                    Else
                        hist.DoPosting(transType.BillingResepBebas, Trim(.Noresep.Value))
                        btnBayar.Enabled = True
                    End If
                End If
            End With
            resepBebas.Dispose()
            resepBebas = Nothing
            ' prefix is still empty here, so _Open reloads using the number in txtNoResep,
            ' including a newly generated one.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, prefix, bupdate)

        End Sub

        ''' <summary>
        ''' The sales type code is set on History before DoUnposting, which receives the
        ''' prescription number as typed.
        ''' </summary>
        Private Sub _unposting()
            Dim hist As New History()
            hist.KdPenjualan = Trim(ddlJenisPenjualan.SelectedItem.Value)
            hist.DoUnposting(transType.unpostingResepBebas, txtNoResep.Text)
        End Sub

        ''' <summary>
        ''' Voiding is unposting guarded by a payment check. Any non-void payment raises an
        ''' exception before anything changes, and a successful unpost is followed by a reload in
        ''' unposted mode.
        ''' </summary>
        Private Sub _Void()
            Dim byrBebas As New byrBebas
            With byrBebas
                .Noresep = Trim(txtNoResep.Text)
                If .SelectByNoResepNotVoid().Rows.Count > 0 Then
                    byrBebas.Dispose()
                    Throw New Exception("Maaf, Transaksi anda sudah dibayar dan tidak bisa dibatal posting")
                End If
            End With
            byrBebas.Dispose()

            _unposting()
            _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub
#End Region


    End Class


End Namespace
