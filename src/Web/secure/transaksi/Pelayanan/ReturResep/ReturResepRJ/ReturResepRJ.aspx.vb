' Drives the outpatient prescription-return page, where a return header keyed by No. Bukti
' (returResepHD) and its item lines (returResepDT) are opened, edited, saved, posted, unposted and
' deleted through toolbar commands and grid events. Most helpers read their keys straight from
' page controls, chiefly txtNoBukti, txtNoResep and txtCounter, so a handler must fill those
' before calling the helper that uses them. Adding or copying lines always runs _save first so
' that a header and its number exist; the lines are written next, and the grid refresh then
' recomputes totals and tax. Once a header is posted, _Open and _initToolbarAfterPosting lock
' editing and offer only unposting. Grid views are kept in Session so that sorting can rebind
' without a new query.
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRJ
''' <summary>
''' Code-behind for the return page. State between postbacks lives in the controls' values and in
''' the Session keys DictatedDV, DictatedDVSR, SortExp and SortDir.
''' </summary>
Public Class returResep
    Inherits PageBase

    ''' <summary>
    ''' Menu and permission key for this page. It is checked on every load, handed to the toolbar as
    ''' its menu ID, and passed to AllowEdit and AllowDelete to decide which toolbar buttons show.
    ''' </summary>
    Private MODULE_ID As String = "85002"
    '------------------------------------------------------------------------------------------
    '   BeginInitializeComponent()
#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    '   EndInitializeComponent()
    '------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------
    '   BeginPage_Load()
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This check runs before the postback test, so every request, postbacks included, is
        ' refused when the user lacks this module.
        If Me(MODULE_ID) = False Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' Everything below only sets up the first view. On postbacks the controls keep their
        ' values and the event handlers do the work.
        If IsPostBack Then Exit Sub

        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)

        ' A False result sends the page to prepareScreen, which shows an empty, unsaved return.
        Dim success As Boolean = ReadQueryString()
        If success Then
            'do nothing
        Else
            prepareScreen()
        End If

        setToolbarVisibleButton()

        ' Each lookup link opens a client-side picker that writes the chosen value into the given
        ' text box. The TextChanged handlers below then load the related data on the next
        ' postback.
        lbtnNoBukti.Attributes.Add("OnClick", "ShowDialogReturRsp('" & txtNoBukti.ClientID & "');")
        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResep('" & txtNoResep.ClientID & "');")
        lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" & AddNewRow_txtKodeBarang.ClientID & "');")

        ' The save button posts back only when the client confirmation function returns true.
        btnSaveRetur.Attributes.Add("onclick", "return konfirmasi()")

        ' Fills the return reason and return type lists from their standard-data groups.
        CommonFunction.SetDropDownLisToStdData(ddlAlsRetur, "FM_ALSRETUR", True)
        CommonFunction.SetDropDownLisToStdData(ddlJenisRetur, "FM_JENISRETUR", True)
        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

        ' Binds data expressions for the whole page once the controls hold their initial values.
        Me.DataBind()

    End Sub
    '   EndPage_Load()
    '------------------------------------------------------------------------------------------

    Private Sub gridReturResep_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReturResep.ItemCreated
        ' Only data rows carry the delete button; header, footer and pager rows are skipped.
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim oImgBtn As ImageButton = e.Item.FindControl("__ibtnDelete")
                If Not oImgBtn Is Nothing Then
                    ' Returning the dialog result from the click handler lets the user cancel the
                    ' delete before any postback happens.
                    oImgBtn.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Each command is refused while the header is posted. In that case the record is reopened so
    ''' that the locked layout is shown again.
    ''' </summary>
    Private Sub gridReturResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridReturResep.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName

            Case "_AddNewRow" 'Tambah Record
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                ' Shows an empty entry form. With txtCounter empty, AddNewRetur will insert a new
                ' line.
                CommonFunction.ShowPanel(panelReturRspAddNewRow, True)
                clearAddNewRow()

            Case "__delete" 'Hapus Record
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                Dim lblKodeItem As Label = e.Item.FindControl("_lblKodeItem")
                ' The grid's data key is the line's Guid counter. _deleteRetur reads the key from
                ' txtCounter, so txtCounter must be set before the call.
                txtCounter.Text = CType(gridReturResep.DataKeys(e.Item.ItemIndex), System.Guid).ToString

                If Not lblKodeItem Is Nothing Then
                    _deleteRetur(lblKodeItem.Text)
                End If

            Case "Edit" 'Ubah Record
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                ' The form is cleared before it is shown and filled, so no value from an earlier
                ' entry survives into the edit.
                clearAddNewRow()
                CommonFunction.ShowPanel(panelReturRspAddNewRow, True)

                Dim lblCounter As Label = e.Item.FindControl("_lblCounter")
                Dim lblKodeItem As Label = e.Item.FindControl("_lblKodeItem")
                Dim lblExpired As Label = e.Item.FindControl("_lblExpired")
                Dim lblNamaItem As Label = e.Item.FindControl("_lblNamaItem")
                Dim lblQtySatuan As Label = e.Item.FindControl("_lblQtySatuan")
                Dim lblSatuan As Label = e.Item.FindControl("_lblSatuanObat")
                Dim lblHarga As Label = e.Item.FindControl("_lblHarga")
                Dim lblSelisih As Label = e.Item.FindControl("_lblSelisih")
                Dim lblSubTotal As Label = e.Item.FindControl("_lblSubTotal")
                Dim lblDiskonPc As Label = e.Item.FindControl("_lblDiskonPc")
                Dim lblEmbalaceR As Label = e.Item.FindControl("_lblEmbalaceR")
                Dim lblEmbalaceO As Label = e.Item.FindControl("_lblEmbalaceO")
                Dim lblKdUangR As Label = e.Item.FindControl("_lblKdUangR")
                Dim lblUangR As Label = e.Item.FindControl("_lblUangR")

                ' Keeping the counter makes AddNewRetur update this line instead of inserting a
                ' new one.
                txtCounter.Text = Trim(lblCounter.Text)
                CommonFunction.SelectListItem(ddlLokasi, Trim(_lblLokasi.Text))
                AddNewRow_txtKodeBarang.Text = Trim(lblKodeItem.Text)
                ' The item code is locked while editing, so only the quantity, prices and charges
                ' of the existing line can change.
                AddNewRow_txtKodeBarang.Enabled = False
                AddNewRow_TglExpired.Text = Trim(lblExpired.Text)
                AddNewRow_lblNamaBarang.Text = Trim(lblNamaItem.Text)
                AddNewRow_txtJumlahObat.Text = Trim(lblQtySatuan.Text)
                AddNewRow_Satuan.Text = Trim(lblSatuan.Text)
                AddNewRow_txtHarga.Text = Trim(lblHarga.Text)
                AddNewRow_txtSelisih.Text = Trim(lblSelisih.Text)
                AddNewRow_txtDiskon.Text = Trim(lblDiskonPc.Text)
                AddNewRow_txtEmbalaceR.Text = Trim(lblEmbalaceR.Text)
                AddNewRow_txtEmbalaceO.Text = Trim(lblEmbalaceO.Text)
                CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(lblKdUangR.Text))

                ' Recomputes the displayed uang R amount by the same rules as hitungUangR, from
                ' the selected code and the patient's company.
                Dim nilaiR As Double = 0
                If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                    nilaiR = 0
                ElseIf Trim(lblKodePerusahaan.Text) = GetSettingParameter("instkry", HisConfiguration.AppId) Then
                    nilaiR = 0
                Else
                    Dim kodeUangR As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                    If kodeUangR = "01" Then
                        nilaiR = Convert.ToDouble(GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                    ElseIf kodeUangR = "02" Then
                        nilaiR = Convert.ToDouble(GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                    ElseIf kodeUangR = "03" Then
                        nilaiR = Convert.ToDouble(GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                    End If

                End If
                ' Shows the fee for the chosen code. The line total placed in the form below is
                ' taken from the grid row as it is.
                AddNewRow_lblUangR.Text = CType(nilaiR, String)

                AddNewRow_txtTotal.Text = Trim(lblSubTotal.Text)

        End Select
    End Sub
    Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        ' Validation must pass before anything is written.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        ' Only edits of an existing line are checked against the prescribed quantity; new lines
        ' skip this test.
        If Len(Trim(txtCounter.Text)) > 0 Then
            ' Loads into AddNewRow_QtyResep the billed quantity of the prescription line with this
            ' counter, or 0.00 when no such line exists.
            _CekQtyResep(Trim(txtCounter.Text))

            Dim JumlahRetur As Double = CType(AddNewRow_txtJumlahObat.Text, Double)
            Dim QtyResep As Double = CType(AddNewRow_QtyResep.Text, Double)

            ' Example: with a billed quantity of 5, a return of 6 throws and nothing is saved,
            ' while a return of 5 or less passes.
            If JumlahRetur > QtyResep Then
                Throw New Exception("Jumlah Retur melebihi jumlah penjualan (" & QtyResep & ") !")
            End If
        End If

        ' Saves the header first and then the line; see AddNewRetur.
        AddNewRetur()
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)

    End Sub
    ''' <summary>
    ''' Discards the entry form without saving.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        clearAddNewRow()

    End Sub

    ''' <summary>
    ''' A new prescription number reloads the prescription, doctor and patient data, and then the
    ''' warehouse name.
    ''' </summary>
    Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
        GetKeterangan()
        _OpenGudang()
    End Sub
    ''' <summary>
    ''' Typing or picking a No. Bukti opens that return.
    ''' </summary>
    Private Sub txtNoBukti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
        _Open(DRAVANIXRecStatus.CurrentRecord)
    End Sub
    Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        ' The location list is rebuilt for the new warehouse, so a location belonging to the old
        ' warehouse cannot stay selected.
        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        _OpenGudang()
    End Sub
    ''' <summary>
    ''' Switches to the copy view. The header and entry form are hidden, and the returnable lines of
    ''' the current prescription are listed.
    ''' </summary>
    Private Sub btnSalinRetur_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalinRetur.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, True)

        UpdateViewGridSalinRetur()

    End Sub
    Private Sub btnSaveRetur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveRetur.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        ' SalinRetur writes the checked lines. It throws when no line is checked or when a checked
        ' quantity is zero.
        SalinRetur()

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Returns to the header view without writing anything.
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)

    End Sub
    Private Sub gridSalinRetur_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinRetur.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim cb As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            ' Client script highlights a row whenever its check box is toggled.
            cb.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If

    End Sub
    Private Sub AddNewRow_ddlUangR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlUangR.SelectedIndexChanged
        ' Recomputes the shown uang R amount when the code changes.
        hitungUangR()
    End Sub
    Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
        ' The tax shown on screen depends on this check box, so it is recomputed on each change.
        hitungTotal()
    End Sub
    Private Sub btnUnposting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
        ' Unposts the current return through _Void.
        _Void()
    End Sub
#Region "Toolbar"

    ''' <summary>
    ''' Print and Void never show here. Save and Approve follow the edit permission, and Delete
    ''' follows the delete permission. _initToolbarAfterPosting overrides these settings for posted
    ''' returns.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(MODULE_ID.Trim)
        End With
    End Sub

    ''' <summary>
    ''' Approve saves and posts, while Save saves without posting; both refuse when the header is
    ''' already posted or the grid has no lines. Next and Previous clear the entry form before
    ''' moving.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove 'posting
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                ElseIf gridReturResep.Items.Count <= 0 Then
                    CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                Else
                    _save(True)
                End If

            Case CSSToolbarItem.tidVoid 'void
                _Void()

            Case CSSToolbarItem.tidDelete 'hapus record
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                Else
                    ' Deletes the lines and then the header. prepareScreen then shows an empty
                    ' return whether or not the delete succeeded.
                    _deleteNoBukti()
                    prepareScreen()

                End If

            Case CSSToolbarItem.tidNew
                prepareScreen()

            Case CSSToolbarItem.tidNext
                clearAddNewRow()
                ' Moves relative to the current No. Bukti. When there is no further record, _Open
                ' leaves the screen unchanged.
                _Open(DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious
                clearAddNewRow()
                _Open(DRAVANIXRecStatus.PreviousRecord)

            Case CSSToolbarItem.tidSave 'save
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                ElseIf gridReturResep.Items.Count <= 0 Then
                    CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                Else
                    _save(False)
                End If
        End Select

    End Sub

#End Region

    Private Function ReadQueryString() As Boolean
        Try
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reloads the clinic list and the location list for the warehouse currently in txtKodeGudang.
    ''' </summary>
    Private Sub initField()

        LoadPoliklinik()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)

    End Sub
    ''' <summary>
    ''' Resets the page to a new, unsaved return: today's dates, no prescription or patient, the tax
    ''' rate from the ppnjual setting, reason and type set to code 00, and an editable grid and
    ''' toolbar.
    ''' </summary>
    Private Sub prepareScreen()

        txtNoBukti.Text = String.Empty
        txtNoResep.Text = String.Empty
        txtTglResep.Text = Format(Now(), "dd-MM-yyyy")
        txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
        txtNoReg.Text = String.Empty
        txtTglReg.Text = Format(Now(), "dd-MM-yyyy")
        txtKodeDokter.Text = String.Empty
        lblNamaDokter.Text = String.Empty
        txtKodeGudang.Text = String.Empty
        lblNamaGudang.Text = String.Empty
        ddlLokasi.Items.Clear()

        lbtnNamaPasienInfo.Text = String.Empty
        lbtnSeks.Text = String.Empty
        lblNoRm.Text = String.Empty
        lbtnNamaPasien.Text = String.Empty
        lbtnAlamat.Text = String.Empty
        lblTelp.Text = String.Empty
        lbtnTglLahir.Text = String.Empty
        lblTipeKunjungan.Text = String.Empty
        lblPerusahaan.Text = String.Empty
        chkPosting.Checked = False
        chkPPn.Checked = False
        lblTotal.Text = "0.00"
        lblPPn.Text = "0.00"
        ' This is the default tax percentage shown until a prescription supplies its own.
        lblKetPPn.Text = GetSettingParameter("ppnjual", HisConfiguration.AppId)

        initField()
        clearAddNewRow()
        ' With txtNoBukti empty, the grid is refilled for an empty No. Bukti and the totals are
        ' recomputed.
        UpdateViewGridReturRsp()

        ' Columns 0 and 1 hold the row action buttons; they are shown only for unposted returns.
        gridReturResep.Columns(0).Visible = True
        gridReturResep.Columns(1).Visible = True

        CommonFunction.ShowPanel(pnlPosting, False)
        setToolbarVisibleButton()

        btnSalinRetur.Enabled = True

        CommonFunction.SelectListItem(ddlAlsRetur, "00")
        CommonFunction.SelectListItem(ddlJenisRetur, "00")

        ' With an empty registration number the banner is cleared.
        PatientBanner.RegistrationNo = txtNoReg.Text.Trim
        PatientBanner.AppID = "RJ_"
        PatientBanner.JobOrderNo = String.Empty
        PatientBanner.GetPatientBannerInformation()

    End Sub
    ''' <summary>
    ''' Empties the line entry form. An empty txtCounter is what makes the next AddNewRetur insert
    ''' rather than update.
    ''' </summary>
    Private Sub clearAddNewRow()
        txtCounter.Text = String.Empty
        AddNewRow_txtKodeBarang.Enabled = True
        AddNewRow_txtKodeBarang.Text = String.Empty
        AddNewRow_lblNamaBarang.Text = String.Empty
        AddNewRow_txtJumlahObat.Text = "0.00"
        AddNewRow_QtyResep.Text = "0.00"
        lblError.Text = String.Empty
        AddNewRow_Satuan.Text = String.Empty
        AddNewRow_TglExpired.Text = String.Empty
        AddNewRow_txtHarga.Text = "0.00"
        AddNewRow_txtSelisih.Text = "0.00"
        AddNewRow_txtTotal.Text = "0.00"

        ' The uang R list is reloaded from the EMBALACE group before hitungUangR reads its
        ' selection.
        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, "EMBALACE", False)
        hitungUangR()

        AddNewRow_txtDiskon.Text = "0.00"
        AddNewRow_txtEmbalaceR.Text = "0.00"
        AddNewRow_txtEmbalaceO.Text = "0.00"

        ' Shows the posted notice to match chkPosting, which _Open sets from the header.
        If chkPosting.Checked = True Then
            CommonFunction.ShowPanel(pnlPosting, True)
        Else
            CommonFunction.ShowPanel(pnlPosting, False)
        End If
    End Sub
    ''' <summary>
    ''' Order matters: _OpenResep fills txtNoReg and txtKodeDokter, which _OpenDokter and
    ''' _OpenRegistrasi then read.
    ''' </summary>
    Private Sub GetKeterangan()
        _OpenResep()
        _OpenDokter()
        _OpenRegistrasi()
    End Sub
    ''' <summary>
    ''' Computes tax and grand total from lblTotal, which UpdateViewGridReturRsp sets to the sum of
    ''' the line amounts. Example: a total of 100,000 with a rate of 10 and chkPPn checked gives PPn
    ''' 10,000 and a grand total of 110,000.00; with chkPPn unchecked, PPn is 0 and the grand total
    ''' is 100,000.00.
    ''' </summary>
    Private Sub hitungTotal()
        Dim total As Double = 0
        total = CType(lblTotal.Text, Double)

        Dim IsPPn As Boolean = False
        Dim RasioPPn, PPn As Double
        RasioPPn = 0
        PPn = 0

        Dim GrandTotal As Double = 0

        IsPPn = chkPPn.Checked
        If IsPPn = False Then
            RasioPPn = 0
        Else
            ' The rate comes from lblKetPPn, which is set from the header, the prescription or the
            ' ppnjual setting.
            RasioPPn = CType(lblKetPPn.Text, Double)
        End If
        PPn = total * RasioPPn / 100

        GrandTotal = total + PPn


        lblPPn.Text = Format(PPn, "#,##0.00")
        ' GrandTotal is converted to Integer before formatting, so the shown total has no fraction
        ' part; for example, 100,250.60 shows as 100,251.00.
        lblTotalAftPPn.Text = Format(CType(GrandTotal, Integer), "#,##0.00")

    End Sub
    ''' <summary>
    ''' Maps the selected uang R code to an amount from settings: 01 uses uangrmurah, 02 uses
    ''' uangrsdg and 03 uses uangrmahal. The amount is 0 with no selection, for any other code, or
    ''' when the patient's company code in lblKodePerusahaan equals the instkry setting.
    ''' </summary>
    Private Sub hitungUangR()
        '*** Nilai UangR
        Dim nilaiR As Double = 0
        If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
            nilaiR = 0
        ElseIf Trim(lblKodePerusahaan.Text) = GetSettingParameter("instkry", HisConfiguration.AppId) Then
            nilaiR = 0
        Else
            Dim kodeUangR As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
            If kodeUangR = "01" Then
                nilaiR = Convert.ToDouble(GetSettingParameter("uangrmurah", HisConfiguration.AppId))
            ElseIf kodeUangR = "02" Then
                nilaiR = Convert.ToDouble(GetSettingParameter("uangrsdg", HisConfiguration.AppId))
            ElseIf kodeUangR = "03" Then
                nilaiR = Convert.ToDouble(GetSettingParameter("uangrmahal", HisConfiguration.AppId))
            End If
        End If
        AddNewRow_lblUangR.Text = CType(nilaiR, String)
    End Sub
    '------------------------------------------------------------------------------------------
    '   BeginPosting Functions
    Private Function IsPosting() As Boolean
        ' Returns True only when a header exists for the trimmed No. Bukti and its Posting flag is
        ' set; an empty or unknown number gives False.
        Dim oHd As New returResepHD
        With oHd
            .Nobukti = New SqlString(txtNoBukti.Text.Trim)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                IsPosting = .Posting.Value
            Else
                IsPosting = False
            End If
        End With
        oHd.Dispose()
        oHd = Nothing
    End Function
    ''' <summary>
    ''' Applies the read-only layout for a posted return: no adding, no row buttons and no copy.
    ''' Only Void is offered, and only to users who may edit.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        btnAddNewRow.Enabled = False

        gridReturResep.Columns(0).Visible = False
        gridReturResep.Columns(1).Visible = False

        CommonFunction.ShowPanel(pnlPosting, True)
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(MODULE_ID.Trim)
        End With

        btnSalinRetur.Enabled = False
    End Sub
    '   EndPosting Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginBind Data Functions
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")
        ' Loads a header into the screen. Max, when given, is the number to open instead of
        ' txtNoBukti; _save uses it to open a newly created return. The entry form is always
        ' hidden first.
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)

        Dim oHd As New returResepHD
        With oHd
            If Len(Trim(Max)) = 0 Then
                .Nobukti = New SqlString(txtNoBukti.Text)
            Else
                .Nobukti = New SqlString(Trim(Max))
            End If

            ' The row found by SelectOne fills the returResepHD fields read below.
            If .SelectOne(recStatus).Rows.Count > 0 Then
                initField()

                txtNoBukti.Text = Trim(.Nobukti.Value)
                txtNoResep.Text = Trim(.BuktiRsp.Value)
                ' GetKeterangan needs txtNoResep set first. It also reloads the warehouse and tax
                ' rate from the prescription, which the following lines then overwrite with the
                ' header's own values.
                GetKeterangan()
                txtTanggal.Text = Format(.Tgtrans.Value.Date, "dd-MM-yyyy")
                txtKodeGudang.Text = CType(.Kdgudang.Value, String).Trim
                _OpenGudang()
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                CommonFunction.SelectListItem(ddlLokasi, Trim(.Kdlokasi.Value))

                chkPosting.Checked = .Posting.Value
                chkPPn.Checked = .PPn.Value
                lblKetPPn.Text = Format(.FPPn.Value, "#,##0.00")
                ' Applies the same lock-down as _initToolbarAfterPosting for posted returns; the
                ' else branch restores editing.
                If chkPosting.Checked Then
                    btnAddNewRow.Enabled = False

                    gridReturResep.Columns(0).Visible = False
                    gridReturResep.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlPosting, True)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(MODULE_ID.Trim)
                    End With
                    btnSalinRetur.Enabled = False

                Else
                    btnAddNewRow.Enabled = True

                    gridReturResep.Columns(0).Visible = True
                    gridReturResep.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlPosting, False)

                    setToolbarVisibleButton()

                    btnSalinRetur.Enabled = True

                End If
                CommonFunction.SelectListItem(ddlAlsRetur, Trim(.KdAlsRetur.Value))
                CommonFunction.SelectListItem(ddlJenisRetur, Trim(.KdJenisRetur.Value))
            Else
                ' Only a failed lookup of the current record resets the screen; a failed Next or
                ' Previous leaves the shown return unchanged.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If

                txtNoBukti.Text = String.Empty
                txtNoResep.Text = String.Empty
                txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                txtNoReg.Text = String.Empty
                txtKodeDokter.Text = String.Empty
                lblNamaDokter.Text = String.Empty
                ' A new return starts in the default warehouse taken from the gdreturrj setting.
                txtKodeGudang.Text = GetSettingParameter("gdreturrj", HisConfiguration.AppId)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                _OpenGudang()
                CommonFunction.SelectListItem(ddlLokasi, GetSettingParameter("lkreturrj", HisConfiguration.AppId))
                ddlLokasi.Items.Clear()

                lbtnNamaPasienInfo.Text = String.Empty
                lblNoRm.Text = String.Empty
                lbtnNamaPasien.Text = String.Empty
                lbtnSeks.Text = String.Empty
                lbtnAlamat.Text = String.Empty
                lblTelp.Text = String.Empty
                lbtnTglLahir.Text = String.Empty
                lblTipeKunjungan.Text = String.Empty
                lblPerusahaan.Text = String.Empty
                chkPosting.Checked = False
                chkPPn.Checked = False
                lblTotal.Text = "0.00"
                lblPPn.Text = "0.00"
                lblKetPPn.Text = GetSettingParameter("ppnjual", HisConfiguration.AppId)

                initField()
                CommonFunction.SelectListItem(ddlLokasi, GetSettingParameter("lkreturrj", HisConfiguration.AppId))
                clearAddNewRow()
                UpdateViewGridReturRsp()

                gridReturResep.Columns(0).Visible = True
                gridReturResep.Columns(1).Visible = True

                CommonFunction.ShowPanel(pnlPosting, False)
                setToolbarVisibleButton()

                btnSalinRetur.Enabled = True

                CommonFunction.SelectListItem(ddlAlsRetur, "00")
                CommonFunction.SelectListItem(ddlJenisRetur, "00")

            End If
        End With

        oHd.Dispose()
        oHd = Nothing

        ' The grid is rebound after the page-wide DataBind so that it shows this return's lines
        ' and recalculated totals.
        Page.DataBind()
        UpdateViewGridReturRsp()
    End Sub
    '   EndBind Data Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginDelete Data Functions
    Private Sub _deleteNoBukti()
        ' Nothing is deleted for an unsaved return.
        If Len(txtNoBukti.Text.Trim) = 0 Then Exit Sub

        ' The lines are deleted first, then the header.
        _deleteAllRetur()

        Dim oHd As New returResepHD
        With oHd
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))
            If .Delete Then
                prepareScreen()
            End If
        End With
        oHd.Dispose()
        oHd = Nothing

    End Sub
    '   EndDelete Data Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginSave Data Functions
    Private Sub _save(Optional ByVal fposting As Boolean = False)
        ' Writes the header from the screen and, when fposting is True, posts it. Before exiting,
        ' _Open reloads the screen from the database.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        '*** Cek Status Lokasi
        If GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim TipeTransaksi As String = "1013" 'baru
            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(TipeTransaksi))
        End If

        Dim newID As String = ""
        Dim count As Integer = 1
        Dim oHd As New returResepHD
        Dim IsDataExist As Boolean = False
        With oHd
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))

            ' Existence is tested before the number is replaced, so an empty No. Bukti always
            ' leads to Insert.
            IsDataExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            If Len(Trim(txtNoBukti.Text)) = 0 Then
                Dim oDocNumber As New returResepHD
                ' For a new return, a number is obtained from oHd's default indexed member with
                ' the current time and kept in newID for reopening.
                newID = oHd(DateTime.Now).Value
                .Nobukti = New SqlString(Trim(newID))
            Else
                .Nobukti = New SqlString(Trim(txtNoBukti.Text))
            End If

            .Tgtrans = New SqlDateTime(CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy"))
            .Kdgudang = New SqlString(Trim(txtKodeGudang.Text))
            .Kdlokasi = New SqlString(Trim(ddlLokasi.SelectedItem.Value))
            .BuktiRsp = New SqlString(Trim(txtNoResep.Text))
            .PPn = New SqlBoolean(chkPPn.Checked)
            .FPPn = New SqlDouble(Convert.ToDouble(GetSettingParameter("ppnjual", HisConfiguration.AppId)))
            ' The header is always written unposted; posting happens only through DoPosting below.
            .Posting = New SqlBoolean(False)
            .Updater = New SqlString(LoggedOnUserID)
            .Lupdate1 = New SqlDateTime(DateTime.Now)
            .Tipe = New SqlString("1")

            .KdAlsRetur = New SqlString(Trim(ddlAlsRetur.SelectedItem.Value))
            .KdJenisRetur = New SqlString(Trim(ddlJenisRetur.SelectedItem.Value))

            If IsDataExist Then
                .Update()
            Else
                .Insert()
            End If

            ' Posting reads the prescription to get the registration number and doctor for the
            ' history entry, then posts the return under its No. Bukti.
            If fposting Then
                Dim oResepHD As New resepHd
                With oResepHD
                    .Noresep = New SqlString(txtNoResep.Text.Trim)
                    .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                End With

                Dim oHistory As New History
                With oHistory
                    .nomorRegistrasi = oResepHD.Noreg.Value.Trim
                    .updater = LoggedOnUserID
                    .KdDokter = oResepHD.Dokter.Value.Trim
                    .tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    oResepHD.Dispose()
                    oResepHD = Nothing

                    .DoPosting(TransType.returresep, Trim(oHd.Nobukti.Value))
                End With
            End If

        End With

        oHd.Dispose()
        oHd = Nothing

        ' newID is empty for an existing return, so _Open falls back to txtNoBukti; for a new
        ' return it opens the number just created.
        _Open(DRAVANIXRecStatus.CurrentRecord, newID)

    End Sub
    '   EndSave Data Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginUnposting Function
    Private Sub _Void()
        ' Needs a valid page and a saved No. Bukti. On successful unposting the return is
        ' reopened, which restores the editable layout.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        If Len(txtNoBukti.Text.Trim) = 0 Then Exit Sub

        Dim oTrans As New History
        oTrans.KdDokter = Trim(txtKodeDokter.Text)
        Dim success As Boolean = oTrans.DoUnposting(TransType.unpostingReturRJ, Trim(txtNoBukti.Text))
        If success Then _Open(DRAVANIXRecStatus.CurrentRecord)
    End Sub
    '   EndUnposting Function
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginAddNewRetur & deleteRetur Functions
    Private Sub AddNewRetur(Optional ByVal bposting As Boolean = False)
        ' Saves one line from the entry form. _save runs first so that a header exists and, for a
        ' new return, txtNoBukti holds its new number before the line is keyed to it.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        _save()

        Dim oRetur As New returResepDT
        Dim success As Boolean = False
        Dim IsDataExist As Boolean = False

        With oRetur
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))

            ' An empty counter means a new line. Otherwise the line is looked up, so a counter
            ' whose row no longer exists leads to an insert rather than an update.
            If Len(Trim(txtCounter.Text)) = 0 Then
                IsDataExist = False
            Else
                .Nobukti = New SqlString(Trim(txtNoBukti.Text))
                .Counter = New SqlGuid(Trim(txtCounter.Text))
                IsDataExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If

            .Nobukti = New SqlString(Trim(txtNoBukti.Text))

            If Len(txtCounter.Text.ToString.Trim) > 0 Then
                .Counter = New SqlGuid(Trim(txtCounter.Text))
            End If

            .Kdbarang = New SqlString(Trim(AddNewRow_txtKodeBarang.Text))

            Dim intDiskonPc, subtotal As Double

            Dim nObat, nHarga, nSelisih, nDisPc, TPcs, gDisc, nEmbR, nEmbO As Double
            nObat = CType(AddNewRow_txtJumlahObat.Text, Double)
            nHarga = CType(AddNewRow_txtHarga.Text, Double)
            nSelisih = CType(AddNewRow_txtSelisih.Text, Double)
            nDisPc = CType(AddNewRow_txtDiskon.Text, Double)
            nEmbR = CType(AddNewRow_txtEmbalaceR.Text, Double)
            nEmbO = CType(AddNewRow_txtEmbalaceO.Text, Double)
            ' The money discount is the rounded gross amount minus the rounded discounted amount,
            ' computed separately for price and for selisih. Example: qty 2, price 10,000, selisih
            ' 500 and a 10 percent discount give gross parts of 20,000 and 1,000 and discounted
            ' parts of 18,000 and 900; if pbulat leaves these unchanged, DiskonRp is 2,100.
            TPcs = CommonFunction.pbulat(nObat * nHarga, 50) - CommonFunction.pbulat((nObat * nHarga) * (1 - (nDisPc / 100)), 50)
            gDisc = CommonFunction.pbulat(nObat * nSelisih, 50) - CommonFunction.pbulat((nObat * nSelisih) * (1 - (nDisPc / 100)), 50)
            intDiskonPc = TPcs + gDisc

            .QtySatuan = New SqlDouble(nObat)
            .Satuan = New SqlString(Trim(AddNewRow_Satuan.Text))
            .Expired = New SqlDateTime(CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy"))
            .Posting = New SqlBoolean(bposting)
            .HargaJual = New SqlMoney(nHarga)
            .Selisih = New SqlMoney(nSelisih)
            .BuktiRsp = New SqlString(Trim(txtNoResep.Text))
            .EmbalaceR = New SqlDouble(nEmbR)
            .EmbalaceO = New SqlDouble(nEmbO)

            .DiskonPc = New SqlDouble(nDisPc)
            .DiskonRp = New SqlDouble(intDiskonPc)

            ' Uses the same code-to-amount rules as hitungUangR, but the code is stored only when
            ' a fee applies; otherwise KdUangR is empty and the fee is 0.
            Dim possUangR As Double
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                possUangR = 0
                .KdUangR = New SqlString(String.Empty)
            ElseIf Trim(lblKodePerusahaan.Text) = GetSettingParameter("instkry", HisConfiguration.AppId) Then
                possUangR = 0
                .KdUangR = New SqlString(String.Empty)
            Else
                .KdUangR = New SqlString(Trim(AddNewRow_ddlUangR.SelectedItem.Value))
                Dim kodeUangR As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                If kodeUangR = "01" Then
                    possUangR = Convert.ToDouble(GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                ElseIf kodeUangR = "02" Then
                    possUangR = Convert.ToDouble(GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                ElseIf kodeUangR = "03" Then
                    possUangR = Convert.ToDouble(GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                End If

            End If
            .UangR = New SqlDouble(possUangR)
            ' The line total is the rounded discounted price and selisih amounts plus both
            ' embalace charges and uang R. Continuing the example with embalace 1,000 and 500 and
            ' uang R 300: 18,000 + 900 + 1,000 + 500 + 300 = 20,700.
            subtotal = CommonFunction.pbulat((nObat * nHarga) * (1 - (nDisPc / 100)), 50) + CommonFunction.pbulat((nObat * nSelisih) * (1 - (nDisPc / 100)), 50) + _
                    nEmbR + nEmbO + possUangR

            .Jumlah = New SqlMoney(CDec(subtotal))

            ' An update closes the entry form. An insert leaves it open and, on success, cleared
            ' for the next item.
            If IsDataExist Then
                .Counter = New SqlGuid(txtCounter.Text)
                success = .Update
                CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            Else
                success = .Insert
            End If
        End With

        ' On failure the grid and form keep their state so the entry can be corrected.
        If success = True Then
            UpdateViewGridReturRsp()
            clearAddNewRow()
        End If

        oRetur.Dispose()
        oRetur = Nothing

    End Sub
    ''' <summary>
    ''' Deletes the line keyed by txtNoBukti and txtCounter, so the caller must set txtCounter
    ''' first. Nothing happens for an unsaved return.
    ''' </summary>
    Private Sub _deleteRetur(ByVal ItemID As String)
        If Len(Trim(txtNoBukti.Text)) = 0 Then
            Exit Sub
        End If

        Dim oRetur As New returResepDT
        With oRetur
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))
            .Counter = New SqlGuid(Trim(txtCounter.Text))
            .Delete()
        End With

        oRetur.Dispose()
        oRetur = Nothing

        clearAddNewRow()
        UpdateViewGridReturRsp()

    End Sub
    ''' <summary>
    ''' Removes every line of the current return in one call; it is used before the header is
    ''' deleted.
    ''' </summary>
    Private Sub _deleteAllRetur()
        If Len(Trim(txtNoBukti.Text)) = 0 Then
            Exit Sub
        End If

        Dim oHd As New returResepDT
        With oHd
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))
            .DeleteByNoBukti()
        End With

        oHd.Dispose()
        oHd = Nothing
    End Sub
    '   EndAddNewRetur & deleteRetur Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginBind DataGrid Functions
    Private Sub UpdateViewGridReturRsp()
        ' Reloads the lines of the current return, copies each jumlah into a subtotal column for
        ' the grid, and sums them into lblTotal. Example: lines of 18,000 and 2,700 give
        ' 20,700.00.
        Dim oHd As New returResepDT
        Dim DV_Data As DataTable
        Dim subTotal As Double = 0
        Dim GrandTotal As Double = 0

        With oHd
            .Nobukti = New SqlString(Trim(txtNoBukti.Text))
            DV_Data = .SelectByNoBukti()
        End With

        oHd.Dispose()
        oHd = Nothing

        ' The subtotal column is added to a freshly loaded table on each call.
        DV_Data.Columns.Add("subtotal", GetType(Decimal))

        Dim dr() As System.Data.DataRow
        dr = DV_Data.Select

        If dr.Length > 0 Then
            For i As Integer = 1 To dr.Length
                subTotal = CType(dr(i - 1)("jumlah"), Double)
                GrandTotal = GrandTotal + subTotal
                dr(i - 1)("subtotal") = subTotal
            Next
        End If

        lblTotal.Text = Format(GrandTotal, "#,##0.00")

        gridReturResep.DataSource = DV_Data.DefaultView
        gridReturResep.DataBind()
        ' The view is kept in Session so that sorting can rebind without another query.
        Session("DictatedDV") = DV_Data.DefaultView

        ' Tax and grand total depend on the new lblTotal, so they are recomputed last.
        hitungTotal()

    End Sub
    '   EndBind DataGrid Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginOpenReference Functions
    Private Sub _OpenGudang()
        ' Shows the warehouse name for txtKodeGudang, or clears it when the code is not found.
        Dim oGudang As New Gudang
        With oGudang
            .KdGudang = New SqlString(Trim(txtKodeGudang.Text))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With

        oGudang.Dispose()
        oGudang = Nothing
    End Sub
    ''' <summary>
    ''' Shows the doctor name for txtKodeDokter, or leaves it blank when the code is not found.
    ''' </summary>
    Private Sub _OpenDokter()
        Dim oDokter As New Dokter
        With oDokter
            .Kode = New SqlString(Trim(txtKodeDokter.Text))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaDokter.Text = Trim(.Nama.Value)
            Else
                lblNamaDokter.Text = String.Empty
            End If
        End With
        oDokter.Dispose()
        oDokter = Nothing
    End Sub
    ''' <summary>
    ''' Fills patient details for txtNoReg, or clears them when nothing is found. The
    ''' lblKodePerusahaan value set here is what the uang R rules compare with the instkry setting.
    ''' </summary>
    Private Sub _OpenRegistrasi()
        Dim oReg As New Registrasi
        With oReg
            .noreg = New SqlString(Trim(txtNoReg.Text))
            If .SelectForInfoReg(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNoRm.Text = Trim(.Norm.Value)
                ' The info link shows the name and family name, with the company on a second line.
                lbtnNamaPasienInfo.Text = .Nama.Value & " " & .Marga.Value & "<br />" & .NmInstansi.Value
                lbtnNamaPasien.Text = .Nama.Value & " " & .Marga.Value
                lbtnAlamat.Text = .Alamat.Value
                lblTelp.Text = .NoTelepon.Value
                lbtnTglLahir.Text = Format(.TglLahir.Value.Date, "dd-MM-yyyy")
                lblTipeKunjungan.Text = .TipeKunjungan.Value
                lblKodePerusahaan.Text = .KdPerusahaan.Value
                lblPerusahaan.Text = .NmInstansi.Value

                CommonFunction.SelectListItem(ddlPoliklinik, Trim(.KdPoli.Value))

            Else
                lbtnNamaPasienInfo.Text = String.Empty
                lblNoRm.Text = String.Empty
                lbtnNamaPasien.Text = String.Empty
                lbtnAlamat.Text = String.Empty
                lblTelp.Text = String.Empty
                lbtnTglLahir.Text = String.Empty
                lblTipeKunjungan.Text = String.Empty
                lblKodePerusahaan.Text = String.Empty
                lblPerusahaan.Text = String.Empty
            End If
        End With
        oReg.Dispose()
        oReg = Nothing

        ' The banner is refreshed from the same registration number in both branches.
        PatientBanner.RegistrationNo = txtNoReg.Text.Trim
        PatientBanner.AppID = "RJ_"
        PatientBanner.JobOrderNo = String.Empty
        PatientBanner.GetPatientBannerInformation()

    End Sub
    ''' <summary>
    ''' An empty prescription number leaves every field as it is.
    ''' </summary>
    Private Sub _OpenResep()
        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If

        Dim oResep As New resepHd
        With oResep
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            ' A prescription that is found supplies the registration, doctor, clinic, tax flag and
            ' rate, and warehouse with its location list; a missing one clears these fields.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNoReg.Text = Trim(.Noreg.Value)
                txtTglResep.Text = Format(.Tglresep.Value, "dd-MM-yyyy")
                txtTglReg.Text = Format(.TglReg.Value, "dd-MM-yyyy")
                txtKodeDokter.Text = Trim(.Dokter.Value)
                CommonFunction.SelectListItem(ddlPoliklinik, Trim(.Kdpoli.Value))
                chkPPn.Checked = .PPn.Value
                Dim FPPn As Double
                FPPn = .FPPn.Value
                lblKetPPn.Text = FPPn.ToString
                txtKodeGudang.Text = Trim(.Kdgudang.Value)
                _OpenGudang()
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
            Else
                txtNoReg.Text = String.Empty
                txtTglResep.Text = Format(Now(), "dd-MM-yyyy")
                txtTglReg.Text = Format(Now(), "dd-MM-yyyy")
                txtKodeDokter.Text = String.Empty
                ddlPoliklinik.Items.Clear()
                txtKodeGudang.Text = String.Empty
                ddlLokasi.Items.Clear()
                chkPPn.Checked = False
                lblKetPPn.Text = "0.00"
            End If
        End With

        oResep.Dispose()
        oResep = Nothing
    End Sub
    ''' <summary>
    ''' Puts into AddNewRow_QtyResep the billed quantity of the line in prescription txtNoResep with
    ''' the given counter, or 0.00 when there is none.
    ''' </summary>
    Private Sub _CekQtyResep(ByVal counter As String)
        Dim oResep As New resepDt
        With oResep
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            .Counter = New SqlGuid(Trim(counter))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                AddNewRow_QtyResep.Text = .QtyDitagih.Value.ToString
            Else
                AddNewRow_QtyResep.Text = "0.00"
            End If
        End With

        oResep.Dispose()
        oResep = Nothing
    End Sub
    '   EndOpenReference Functions
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '   BeginSALINRETUR
    Private Sub UpdateViewGridSalinRetur()
        ' Lists the returnable lines of the current prescription for the sale type in the jnjualrj
        ' setting, and keeps the view in Session for sorting.
        Dim DV_Data As DataTable

        Dim oResep As New resepDt
        With oResep
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            .JnJual = New SqlString(GetSettingParameter("jnjualrj", HisConfiguration.AppId))
            DV_Data = .SelectForReturRsp()
        End With

        oResep.Dispose()
        oResep = Nothing

        gridSalinRetur.DataSource = DV_Data.DefaultView
        gridSalinRetur.DataBind()
        Session("DictatedDVSR") = DV_Data.DefaultView

    End Sub
    ''' <summary>
    ''' The table is passed ByRef so that the caller's variable receives the new table. Its columns
    ''' are the fields SalinRetur fills for each chosen line and passes to InsertSalinRetur.
    ''' </summary>
    Private Sub CreateTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("nobukti", System.Type.GetType("System.String"))
            .Columns.Add("kdbarang", System.Type.GetType("System.String"))
            .Columns.Add("counter", System.Type.GetType("System.String"))
            .Columns.Add("qty", System.Type.GetType("System.Double"))
            .Columns.Add("satuan", System.Type.GetType("System.String"))
            .Columns.Add("harga", System.Type.GetType("System.Double"))
            .Columns.Add("selisih", System.Type.GetType("System.Double"))
            .Columns.Add("diskonpc", System.Type.GetType("System.Double"))
            .Columns.Add("diskonrp", System.Type.GetType("System.Double"))
            .Columns.Add("expired", System.Type.GetType("System.DateTime"))
            .Columns.Add("posting", System.Type.GetType("System.Boolean"))
            .Columns.Add("noresep", System.Type.GetType("System.String"))
            .Columns.Add("qtykemasr", System.Type.GetType("System.Double"))
            .Columns.Add("embalacer", System.Type.GetType("System.Double"))
            .Columns.Add("kemasr", System.Type.GetType("System.String"))
            .Columns.Add("qtykemaso", System.Type.GetType("System.Double"))
            .Columns.Add("embalaceo", System.Type.GetType("System.Double"))
            .Columns.Add("kemaso", System.Type.GetType("System.String"))
            .Columns.Add("kduangr", System.Type.GetType("System.String"))
            .Columns.Add("uangr", System.Type.GetType("System.Double"))
            .Columns.Add("jumlah", System.Type.GetType("System.Double"))
        End With

    End Sub
    ''' <summary>
    ''' Copies every checked line of the copy grid into the return. All rows are read and checked
    ''' before anything is written, so a zero quantity or an empty selection throws with no change
    ''' to the database.
    ''' </summary>
    Private Sub SalinRetur()
        Dim tblFin As DataTable
        Dim cin As Integer = 0
        Dim msgInfor As New System.Text.StringBuilder
        CreateTmpTable(tblFin)
        For Each row As DataGridItem In gridSalinRetur.Items
            Dim cbPilih As CheckBox = CType(row.FindControl("_chkPesan"), CheckBox)
            Dim lblCounter As Label = CType(row.FindControl("_lblCounter"), Label)
            Dim lblNoResep As Label = CType(row.FindControl("_lblNoResep"), Label)
            Dim lblKodeItem As Label = CType(row.FindControl("_lblKdBarang"), Label)
            Dim txtQtyRetur As TextBox = CType(row.FindControl("txtQtyRetur"), TextBox)
            Dim lblSatuan As Label = CType(row.FindControl("_lblSatuan"), Label)
            Dim lblHarga As Label = CType(row.FindControl("_lblHarga"), Label)
            Dim lblSelisih As Label = CType(row.FindControl("_lblSelisih"), Label)
            Dim lblDiskonPc As Label = CType(row.FindControl("_lblDiskonPc"), Label)
            Dim lblExpired As Label = CType(row.FindControl("_lblExpired"), Label)
            Dim lblQtyKemasR As Label = CType(row.FindControl("_lblQtyKemasR"), Label)
            Dim lblKemasR As Label = CType(row.FindControl("_lblKemasR"), Label)
            Dim lblEmbalaceR As Label = CType(row.FindControl("_lblEmbalaceR"), Label)
            Dim lblQtyKemasO As Label = CType(row.FindControl("_lblQtyKemasO"), Label)
            Dim lblKemasO As Label = CType(row.FindControl("_lblKemasO"), Label)
            Dim lblEmbalaceO As Label = CType(row.FindControl("_lblEmbalaceO"), Label)
            Dim lblKdUangR As Label = CType(row.FindControl("_lblKdUangR"), Label)
            Dim lblUangR As Label = CType(row.FindControl("_lblUangR"), Label)

            If cbPilih.Checked = True Then
                cin = cin + 1

                Dim nObat, nHarga, nSelisih, nDisPc, TPcs, gDisc, nTotal, nDiskonRp, nEmbR, nEmbO, nUangR As Double
                Dim row0 As DataRow = tblFin.NewRow
                ' This value is taken from txtNoBukti before _save runs, so for a new return it is
                ' still empty; the saved number is passed to InsertSalinRetur separately.
                row0("nobukti") = Trim(txtNoBukti.Text)
                row0("kdbarang") = Trim(lblKodeItem.Text)
                row0("counter") = Trim(lblCounter.Text)

                nObat = CType(Trim(txtQtyRetur.Text), Double)
                nHarga = CType(Trim(lblHarga.Text), Double)
                nSelisih = CType(Trim(lblSelisih.Text), Double)
                nDisPc = CType(Trim(lblDiskonPc.Text), Double)
                nEmbR = CType(Trim(lblEmbalaceR.Text), Double)
                nEmbO = CType(Trim(lblEmbalaceO.Text), Double)
                nUangR = CType(Trim(lblUangR.Text), Double)
                ' Uses the same discount and total rules as AddNewRetur, but the uang R amount is
                ' the one shown in the row rather than one recomputed from settings.
                TPcs = CommonFunction.pbulat(nObat * nHarga, 50) - CommonFunction.pbulat((nObat * nHarga) * (1 - (nDisPc / 100)), 50)
                gDisc = CommonFunction.pbulat(nObat * nSelisih, 50) - CommonFunction.pbulat((nObat * nSelisih) * (1 - (nDisPc / 100)), 50)
                nDiskonRp = TPcs + gDisc
                nTotal = CommonFunction.pbulat((nObat * nHarga) * (1 - (nDisPc / 100)), 50) + CommonFunction.pbulat((nObat * nSelisih) * (1 - (nDisPc / 100)), 50) + nEmbR + nEmbO + nUangR

                ' This is checked after computing; a zero quantity in any checked row stops the
                ' whole copy.
                If nObat = 0 Then
                    Throw New Exception("Qty Retur harus lebih dari 0 !")
                End If

                row0("qty") = nObat
                row0("satuan") = Trim(lblSatuan.Text)
                row0("harga") = nHarga
                row0("selisih") = nSelisih
                row0("diskonpc") = nDisPc
                row0("diskonrp") = nDiskonRp
                row0("expired") = CommonFunction.CDate(lblExpired.Text, "dd-MM-yyyy")
                row0("posting") = False
                row0("noresep") = Trim(lblNoResep.Text)
                row0("qtykemasr") = CType(Trim(lblQtyKemasR.Text), Double)
                row0("embalacer") = nEmbR
                row0("kemasr") = Trim(lblKemasR.Text)
                row0("qtykemaso") = CType(Trim(lblQtyKemasO.Text), Double)
                row0("embalaceo") = nEmbO
                row0("kemaso") = Trim(lblKemasO.Text)
                row0("uangr") = nUangR
                row0("kduangr") = Trim(lblKdUangR.Text)
                row0("jumlah") = nTotal

                tblFin.Rows.Add(row0)


            End If
        Next

        ' Throws when no row is checked, before any write.
        If cin = 0 Then
            Throw New Exception("Anda belum memilih Resep yang akan diretur !")
        End If

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)

        ' The header is saved first so that the copied lines have a return to belong to.
        _save()

        Dim oRetur As New returResepDT
        With oRetur
            .InsertSalinRetur(tblFin, DateTime.Now, LoggedOnUserID, Trim(txtNoBukti.Text))
        End With

        oRetur.Dispose()
        oRetur = Nothing

        ' Refreshes the lines and totals after the copy.
        UpdateViewGridReturRsp()

    End Sub
    Private Sub LoadPoliklinik()
        CommonFunction.SetDropDownLisToPoli(ddlPoliklinik, False)
    End Sub
    '   EndSALINRETUR
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    Private Sub gridReturResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
           Handles gridReturResep.SortCommand
        ' Clicking the same column toggles between asc and desc, and a new column starts at asc.
        ' Both grids share SortExp and SortDir, so a column clicked in one grid affects the next
        ' click in the other.
        Dim sortExpression, sortDirection As String
        sortExpression = CType(Session("SortExp"), String)
        sortDirection = CType(Session("SortDir"), String)

        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If sortDirection = "asc" Then sortDirection = "desc" Else sortDirection = "asc"
        End If
        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection
        BindDataGrid(sortExpression & " " & sortDirection, "RTR")
    End Sub
    ''' <summary>
    ''' Rebinds a grid from its view stored in Session; RTR selects the return lines and SR the copy
    ''' list. An empty sort expression keeps the current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "RTR" Then 'Persediaan Retur
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If

            Me.gridReturResep.DataSource = dv
            Me.gridReturResep.DataBind()

        ElseIf grid = "SR" Then
            Dim dv As DataView = CType(Session("DictatedDVSR"), DataView)

            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDVSR") = dv
            End If
            Me.gridSalinRetur.DataSource = dv
            Me.gridSalinRetur.DataBind()
        End If
    End Sub
    Private Sub gridSalinRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
          Handles gridSalinRetur.SortCommand
        ' Applies the same toggle as the return grid, here to the copy list.
        Dim sortExpression, sortDirection As String
        sortExpression = CType(Session("SortExp"), String)
        sortDirection = CType(Session("SortDir"), String)

        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If sortDirection = "asc" Then sortDirection = "desc" Else sortDirection = "asc"
        End If
        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection
        BindDataGrid(sortExpression & " " & sortDirection, "SR")
    End Sub
    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        ' The only choice handled prints the return with report code 89040 and the No. Bukti as
        ' its parameter, writing the preview address into the response.
        Dim tRP As String = rdbCetakan.SelectedValue

        Select Case tRP
            Case "ctkCetakRetur"
                Dim oRpt As MyReport
                oRpt = New MyReport
                With oRpt
                    .ReportCode = "89040"
                    .AddParameters(txtNoBukti.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oRpt.Dispose()
                oRpt = Nothing

        End Select
    End Sub
End Class
End Namespace
