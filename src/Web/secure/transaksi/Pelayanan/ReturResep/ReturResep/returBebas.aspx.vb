Imports System.Web.UI.WebControls
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common
Imports System.text
Imports System.Math

Namespace Web.secure.transaksi.Pelayanan.ReturResep.ReturResep
Partial Class returBebas
    Inherits PageBase

    ''' <summary>
    ''' Module code used three ways: as the key whose page item decides access in Page_Load, as the
    ''' toolbar menu id, and as the argument to the AllowEdit and AllowDelete permission checks.
    ''' </summary>
    Private MODULE_ID As String = "85005"

    ''' <summary>
    ''' Warehouse code that prepareScreen fills from the "gdbbs" setting when it is blank; a new
    ''' page instance is built for each request, so it starts empty and prepareScreen reloads it
    ''' every time.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The access check runs on every request, postbacks included, so a user without the module
    ''' item gets an exception before any handler below can run.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not CBool(Me.Item(MODULE_ID)) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' Everything after this runs only on the first request; postbacks keep the screen state
        ' and go straight to the event handlers.
        If IsPostBack Then
            Exit Sub
        End If

        ' The toolbar needs its group and menu ids before setToolbarVisibleButton applies the edit
        ' and delete permissions.
        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()

        ' The screen has three panels: the header with the return grid, the add/edit row form, and
        ' the copy-from-prescription list; the page opens on the header alone.
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)

        Dim qs As Boolean
        qs = ReadQueryString()
        If qs Then

        Else
            prepareScreen()
        End If

        ' Each lookup link opens a client dialog and passes the client id of the textbox the
        ' chosen value goes into; the TextChanged handlers below then load the related data on the
        ' server.
        lbtnNoBukti.Attributes.Add("OnClick", "ShowDialogReturBebas('" + txtNoBukti.ClientID + "');")
        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogRspBebasRetur('" + txtNoResep.ClientID + "');")
        lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" + txtKodeGudang.ClientID + "');")
        lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" & AddNewRow_txtKodeBarang.ClientID & "');")
        ' The client confirm functions return false to cancel the postback, so the server handlers
        ' for these buttons run only after the user agrees.
        btnSaveRetur.Attributes.Add("onclick", "return konfirmasi()")

        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

        ' Both reason and type lists are filled before DataBind; prepareScreen and _Open later
        ' select "00" or the stored code in them.
        CommonFunction.SetDropDownLisToStdData(ddlAlsRetur, "FM_ALSRETUR", True)
        CommonFunction.SetDropDownLisToStdData(ddlJenisRetur, "FM_JENISRETUR", True)

        DataBind()

    End Sub

#Region "Grid Retur Resep"
    ''' <summary>
    ''' Only data rows carry the delete button; header, footer and pager rows are skipped, and the
    ''' null check covers templates without it.
    ''' </summary>
    Private Sub gridReturResep_ItemCreated(sender As Object, e As DataGridItemEventArgs) Handles gridReturResep.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim imb As ImageButton
                imb = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If imb IsNot Nothing Then
                    ' Returning the dialog result from OnClick stops the delete postback when the
                    ' user declines.
                    imb.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Each command first asks the database whether the return is already posted, so a stale screen
    ''' cannot add, delete or edit lines of a posted document; on that path the record is reopened
    ''' to show its posted state.
    ''' </summary>
    Private Sub gridReturResep_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridReturResep.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "_AddNewRow"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If
                CommonFunction.ShowPanel(panelReturRspAddNewRow, True)
                clearAddNewRow()

            ' Deletion finds the line by document number plus the row's Guid data key, written
            ' into txtCounter here because _deleteRetur reads the counter from that textbox.
            Case "__delete"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If
                Dim lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                txtCounter.Text = CType(gridReturResep.DataKeys(e.Item.ItemIndex), Guid).ToString()
                If Not lblKodeItem Is Nothing Then
                    _deleteRetur(lblKodeItem.Text)
                End If

            ' Edit copies the row's labels into the add-row form; the counter kept in txtCounter
            ' is what later makes AddNewRetur update this line instead of inserting a new one.
            Case "Edit"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If
                Dim cs_lblCounter, cs_lblKemasR, cs_lblKodeItem, cs_lblExpired, cs_lblNamaItem, cs_lblQtySatuan, cs_lblSatuanObat, cs_lblDiskonPc, cs_lblHarga, cs_lblSelisih As Label
                Dim cs_lblEmbalaceR, cs_lblEmbalaceO, cs_lblSubTotal, cs_lblKdUangR, cs_lblUangR As Label
                Dim uangR As Double
                Dim uangrCode As String
                Dim cs_ddlLokasi As DropDownList

                ' clearAddNewRow runs first because it also empties txtCounter and reloads the
                ' uang R list, both of which are filled again just below.
                clearAddNewRow()
                CommonFunction.ShowPanel(panelReturRspAddNewRow, True)

                cs_lblCounter = CType(e.Item.FindControl("_lblCounter"), Label)
                cs_lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), Label)
                cs_lblExpired = CType(e.Item.FindControl("_lblExpired"), Label)
                cs_lblNamaItem = CType(e.Item.FindControl("_lblNamaItem"), Label)
                cs_lblQtySatuan = CType(e.Item.FindControl("_lblQtySatuan"), Label)
                cs_lblSatuanObat = CType(e.Item.FindControl("_lblSatuanObat"), Label)
                cs_lblHarga = CType(e.Item.FindControl("_lblHarga"), Label)
                cs_lblSelisih = CType(e.Item.FindControl("_lblSelisih"), Label)
                cs_lblSubTotal = CType(e.Item.FindControl("_lblSubTotal"), Label)
                cs_lblDiskonPc = CType(e.Item.FindControl("_lblDiskonPc"), Label)
                cs_lblEmbalaceR = CType(e.Item.FindControl("_lblEmbalaceR"), Label)
                cs_lblEmbalaceO = CType(e.Item.FindControl("_lblEmbalaceO"), Label)
                cs_lblKdUangR = CType(e.Item.FindControl("_lblKdUangR"), Label)
                cs_lblUangR = CType(e.Item.FindControl("_lblUangR"), Label)

                txtCounter.Text = Trim(cs_lblCounter.Text)
                CommonFunction.SelectListItem(ddlLokasi, Trim(_lblLokasi.Text))

                AddNewRow_txtKodeBarang.Text = Trim(cs_lblKodeItem.Text)
                ' The item code is locked while editing so the updated line keeps the same item;
                ' clearAddNewRow unlocks it again.
                AddNewRow_txtKodeBarang.Enabled = False
                AddNewRow_TglExpired.Text = Trim(cs_lblExpired.Text)
                AddNewRow_lblNamaBarang.Text = Trim(cs_lblNamaItem.Text)
                AddNewRow_txtJumlahObat.Text = Trim(cs_lblQtySatuan.Text)
                AddNewRow_Satuan.Text = Trim(cs_lblSatuanObat.Text)
                AddNewRow_txtHarga.Text = Trim(cs_lblHarga.Text)
                AddNewRow_txtSelisih.Text = Trim(cs_lblSelisih.Text)
                AddNewRow_txtDiskon.Text = Trim(cs_lblDiskonPc.Text)
                AddNewRow_txtEmbalaceR.Text = Trim(cs_lblEmbalaceR.Text)
                AddNewRow_txtEmbalaceO.Text = Trim(cs_lblEmbalaceO.Text)
                CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(cs_lblKdUangR.Text))

                ' Same lookup as hitungUangR: codes "01", "02" and "03" each read their own
                ' setting value, and any other code or no selection leaves 0.
                uangR = 0
                If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                    uangR = 0
                Else
                    uangrCode = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                    If uangrCode = "01" Then
                        uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                    ElseIf uangrCode = "02" Then
                        uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                    ElseIf uangrCode = "03" Then
                        uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                    End If
                End If
                AddNewRow_lblUangR.Text = uangR

                AddNewRow_txtTotal.Text = Trim(cs_lblSubTotal.Text)
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' For an existing line (counter present) the return quantity is checked against the quantity
    ''' billed on the matching prescription line; a new line has no counter and skips the check.
    ''' </summary>
    Private Sub btnAddNewRow_Click(sender As Object, e As EventArgs) Handles btnAddNewRow.Click
        Dim JumlahRetur As Double
        Dim QtyResep As Double
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        If Len(Trim(txtCounter.Text)) > 0 Then
            ' _CekQtyResep writes the billed quantity into AddNewRow_QtyResep, which is read on
            ' the next lines, so the two steps must stay in this order.
            _CekQtyResep(Trim(txtCounter.Text))

            JumlahRetur = CType(AddNewRow_txtJumlahObat.Text, Double)
            QtyResep = CType(AddNewRow_QtyResep.Text, Double)
            ' Example: billed 5, return 6 raises an exception that shows the billed 5; a return of
            ' exactly 5 is allowed.
            If JumlahRetur > QtyResep Then
                Throw New Exception("Jumlah Retur melebihi jumlah penjualan (" & QtyResep & ") !")
            End If
        End If

        ' AddNewRetur saves the header first, then inserts or updates the line, and refreshes the
        ' grid on success.
        AddNewRetur()
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
    End Sub

    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        clearAddNewRow()
    End Sub

    ''' <summary>
    ''' Loads the prescription header, then the doctor, then the warehouse name, because the
    ''' prescription lookup fills the doctor and warehouse codes that the next lookups read.
    ''' </summary>
    Private Sub txtNoResep_TextChanged(sender As Object, e As EventArgs) Handles txtNoResep.TextChanged
        GetKeterangan()
        _OpenGudang()
    End Sub

    ''' <summary>
    ''' Picking a document number through the dialog reloads that return document with its lines.
    ''' </summary>
    Private Sub txtNoBukti_TextChanged(sender As Object, e As EventArgs) Handles txtNoBukti.TextChanged
        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' The location list depends on the warehouse, so it is rebuilt for the new code before the
    ''' warehouse name is looked up.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(sender As Object, e As EventArgs) Handles txtKodeGudang.TextChanged
        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        _OpenGudang()
    End Sub

#Region "Salin Retur"
    ''' <summary>
    ''' Switches to the copy panel, which lists the lines of the prescription in txtNoResep that can
    ''' be returned.
    ''' </summary>
    Private Sub btnSalinRetur_Clicked(sender As Object, e As EventArgs) Handles btnSalinRetur.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, True)
        UpdateViewGridSalinRetur()
    End Sub

    ''' <summary>
    ''' SalinRetur raises an exception when no row is ticked or a ticked row has zero quantity;
    ''' nothing is saved in those cases.
    ''' </summary>
    Private Sub btnSaveRetur_Click(sender As Object, e As EventArgs) Handles btnSaveRetur.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        SalinRetur()
    End Sub

    ''' <summary>
    ''' Leaves the copy panel without saving anything and shows the header again.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)
    End Sub

    Private Sub gridSalinRetur_ItemCreated(sender As Object, e As DataGridItemEventArgs) Handles gridSalinRetur.ItemCreated
        If ((e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem)) Then
            Dim chk As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            ' colorRow runs on the client when a row's checkbox is clicked.
            chk.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the displayed uang R amount when the user picks another code.
    ''' </summary>
    Private Sub AddNewRow_ddlUangR_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AddNewRow_ddlUangR.SelectedIndexChanged
        hitungUangR()
    End Sub

    ''' <summary>
    ''' Recomputes tax and total after tax from the current lblTotal.
    ''' </summary>
    Private Sub chkPPn_CheckedChanged(sender As Object, e As EventArgs) Handles chkPPn.CheckedChanged
        hitungTotal()
    End Sub

    Private Sub btnUnposting_Click(sender As Object, e As EventArgs) Handles btnUnposting.Click
        _Void()
    End Sub


#Region "Toolbar"

    ''' <summary>
    ''' Print and void stay hidden until a posted document is opened; _Open and
    ''' _initToolbarAfterPosting show void on that path.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = AllowDelete(MODULE_ID.Trim)
        End With
    End Sub

    ''' <summary>
    ''' Approve and Save both need an unposted document with at least one grid row; Approve then
    ''' calls _save with posting on, which saves the header and then posts through History.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(sender As Object, e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Exit Sub
                End If
                If gridReturResep.Items.Count <= 0 Then
                    CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                    Exit Sub
                End If
                ' _save(True) stores the header and runs the posting step, then reopens the
                ' document, which switches the screen to its posted layout.
                _save(True)
            Case CSSToolbarItem.tidVoid
                _Void()
            Case CSSToolbarItem.tidDelete
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved; Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Exit Sub
                End If
                ' Lines are removed before the header inside _deleteNoBukti; prepareScreen then
                ' resets the form to a new document.
                _deleteNoBukti()
                prepareScreen()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            ' Next and Previous move from the current document number; when nothing lies in that
            ' direction, _Open leaves the screen as it is.
            Case CSSToolbarItem.tidNext
                clearAddNewRow()
                _Open(BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                clearAddNewRow()
                _Open(BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If
                If gridReturResep.Items.Count <= 0 Then
                    CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                    Exit Sub
                End If
                _save()
        End Select
    End Sub

#End Region

#Region "Method"

    Private Function ReadQueryString() As Boolean

    End Function

    ''' <summary>
    ''' Fills the location list for the current warehouse and the sale type list whose data key
    ''' comes from the "fldjnjual" setting.
    ''' </summary>
    Private Sub initField()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        CommonFunction.SetDropDownLisToStdData(ddlJenisPenjualan, Methods.GetSettingParameter("fldjnjual", HisConfiguration.AppId), False)
    End Sub

    ''' <summary>
    ''' Resets the whole screen to a blank new return: default warehouse, today's date, cleared
    ''' patient and doctor, PPN off, and an empty grid, since txtNoBukti is blanked before the grid
    ''' reloads.
    ''' </summary>
    Private Sub prepareScreen()
        setToolbarVisibleButton()

        If _kdgudang.Trim.Length = 0 Then
            _kdgudang = Methods.GetSettingParameter("gdbbs", HisConfiguration.AppId)
        End If
        txtKodeGudang.Text = Trim(_kdgudang)

        _OpenGudang()

        txtNoBukti.Text = String.Empty
        txtNoResep.Text = String.Empty
        chkObatBebas.Checked = False
        txtTanggal.Text = Format(Now, "dd-MM-yyyy")
        txtKodeDokter.Text = String.Empty
        lblNamaDokter.Text = String.Empty
        txtDokterLuar.Text = String.Empty
        lbtnNamaPasienInfo.Text = String.Empty
        lbtnNamaPasien.Text = String.Empty
        lbtnAlamat.Text = String.Empty
        lbtnTglLahir.Text = String.Empty

        chkPosting.Checked = False

        chkPPn.Checked = False
        lblTotal.Text = "0.00"
        lblPPn.Text = "0.00"
        ' The PPN rate shown and used by hitungTotal comes from the "ppnjual" setting until a
        ' saved document or prescription supplies its own.
        lblKetPPn.Text = Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)

        initField()

        clearAddNewRow()
        ' With txtNoBukti now empty, the grid reload returns no lines and sets lblTotal back to
        ' zero.
        UpdateViewGridReturRsp()
        ' Columns 0 and 1 hold the row action buttons; they are shown for editable documents and
        ' hidden after posting.
        gridReturResep.Columns(0).Visible = True
        gridReturResep.Columns(1).Visible = True
        CommonFunction.ShowPanel(pnlPosting, False)

        setToolbarVisibleButton()
        btnSalinRetur.Enabled = True

        CommonFunction.SelectListItem(ddlAlsRetur, "00")
        CommonFunction.SelectListItem(ddlJenisRetur, "00")
    End Sub

    ''' <summary>
    ''' Resets the add/edit row form to a new line: an empty counter means AddNewRetur will insert,
    ''' and the location list is rebuilt with the default return location from "lkreturrj".
    ''' </summary>
    Private Sub clearAddNewRow()
        txtCounter.Text = String.Empty
        ddlLokasi.Enabled = True
        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkreturrj", HisConfiguration.AppId))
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
        ' The uang R list is reloaded from the "EMBALACE" standard data before hitungUangR reads
        ' its selection.
        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, "EMBALACE", False)

        hitungUangR()

        AddNewRow_txtDiskon.Text = "0.00"
        AddNewRow_txtEmbalaceR.Text = "0.00"
        AddNewRow_txtEmbalaceO.Text = "0.00"
        ' The posted panel follows the posting checkbox, which _Open sets from the stored header.
        If chkPosting.Checked Then
            CommonFunction.ShowPanel(pnlPosting, True)
        Else
            CommonFunction.ShowPanel(pnlPosting, False)
        End If
    End Sub

    ''' <summary>
    ''' _OpenResep fills txtKodeDokter, which _OpenDokter reads, so this order is required.
    ''' </summary>
    Private Sub GetKeterangan()
        _OpenResep()
        _OpenDokter()
    End Sub

    ''' <summary>
    ''' Example: lblTotal 10,000.00, PPN checked with rate 10 gives tax 1,000.00 and total after tax
    ''' 11,000; unchecked gives tax 0 and the same total.
    ''' </summary>
    Private Sub hitungTotal()
        Dim t As Double
        Dim ppn As Double
        Dim tappn As Double
        t = 0
        t = CType(lblTotal.Text, Double)

        Dim lChecked As Boolean = False
        ppn = 0 : tappn = 0
        Dim j As New Double

        lChecked = chkPPn.Checked
        If Not lChecked Then
            ppn = 0
        Else
            ppn = CType(lblKetPPn.Text, Double)
        End If
        tappn = t * ppn / 100
        j = t + tappn
        lblPPn.Text = Format(tappn, "#,##0.00")
        ' CInt rounds the total after tax to a whole number before it is formatted, so the
        ' decimals shown are always .00.
        lblTotalAftPPn.Text = Format(CInt(j), "#,##0.00")

    End Sub

    ''' <summary>
    ''' Maps the selected uang R code to its configured amount: "01", "02" and "03" read three
    ''' settings, any other code or an empty list gives 0.
    ''' </summary>
    Private Sub hitungUangR()
        Dim uangR As Double = 0
        Dim uangrCode As String
        If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
            uangR = 0
        Else
            uangrCode = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
            If uangrCode = "01" Then
                uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
            ElseIf uangrCode = "02" Then
                uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
            ElseIf uangrCode = "03" Then
                uangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
            End If
        End If
        AddNewRow_lblUangR.Text = uangR
    End Sub

#End Region

#Region "DB"

    ''' <summary>
    ''' Reads the stored posting flag for the document number on screen; an empty or unknown number
    ''' counts as not posted.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim myBusRuleressep As returBebasHd = New returBebasHd
        Dim lPosting As Boolean
        With myBusRuleressep
            .Nobukti = txtNoBukti.Text.Trim
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lPosting = .Posting.Value
            Else
                lPosting = False
            End If
        End With
        myBusRuleressep.Dispose()
        myBusRuleressep = Nothing
        Return lPosting
    End Function

    ''' <summary>
    ''' Puts the screen in posted mode: no new lines, no row action columns, save, approve and
    ''' delete hidden, void shown only to users who may edit.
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
            .VisibleButton(CSSToolbarItem.tidVoid) = AllowEdit(MODULE_ID.Trim)
        End With
        btnSalinRetur.Enabled = False
    End Sub

    ''' <summary>
    ''' Loads a return header relative to a document number, by default txtNoBukti, or Max when
    ''' given; recStatus chooses the current, next or previous record.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        Dim MyBusRules As New returBebasHd
        With MyBusRules

            ' _save passes the newly generated number in Max because txtNoBukti is still empty for
            ' a new document at that point.
            If Len(Trim(Max)) = 0 Then
                .Nobukti = txtNoBukti.Text
            Else
                .Nobukti = Trim(Max)
            End If

            If .SelectOne(recStatus).Rows.Count > 0 Then
                initField()
                txtNoBukti.Text = Trim(.Nobukti.Value)
                txtNoResep.Text = Trim(.BuktiRsp.Value)

                ' Reloads the prescription and doctor details so the patient block matches the
                ' stored prescription number.
                GetKeterangan()

                ' Example: a transaction date of 5 March shows as 05-03-yyyy in the dd-MM-yyyy
                ' form that _save parses back.
                txtTanggal.Text = Format(.Tgtrans.Value.Date, "dd-MM-yyyy")

                '---------gudang --------
                txtKodeGudang.Text = .Kdgudang.Value.Trim
                ' The warehouse and location saved on the document override those _OpenResep may
                ' have set from the prescription.
                _OpenGudang()

                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                CommonFunction.SelectListItem(ddlLokasi, Trim(.Kdlokasi.Value))
                '---------------------------

                chkPosting.Checked = .Posting.Value
                ' The PPN flag and rate come from the stored header, so later setting changes do
                ' not alter a saved document's tax.
                chkPPn.Checked = .PPn.Value
                lblKetPPn.Text = Format(.FPPn.Value, "#,##0.00")

                ' Same posted layout as _initToolbarAfterPosting; the unposted branch restores the
                ' buttons and columns.
                If chkPosting.Checked Then
                    btnAddNewRow.Enabled = False
                    gridReturResep.Columns(0).Visible = False
                    gridReturResep.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlPosting, True)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = AllowEdit(MODULE_ID.Trim)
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
                ' Paging past the first or last document finds no row and leaves the screen
                ' untouched; only a current lookup that fails resets the form.
                If Not (recStatus = BussinessRules.DRAVANIXRecStatus.CurrentRecord) Then
                    MyBusRules.Dispose()
                    MyBusRules = Nothing
                    Exit Sub
                Else
                    txtNoResep.Text = String.Empty
                    txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                    txtKodeDokter.Text = String.Empty
                    lblNamaDokter.Text = String.Empty
                    txtDokterLuar.Text = String.Empty

                    ' A new return from a failed current lookup takes its default warehouse from
                    ' "gdreturrj" instead of the "gdbbs" setting used by prepareScreen.
                    txtKodeGudang.Text = Methods.GetSettingParameter("gdreturrj", HisConfiguration.AppId)
                    CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    _OpenGudang()
                    CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkreturrj", HisConfiguration.AppId))
                    ddlLokasi.Items.Clear()

                    lbtnNamaPasienInfo.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty

                    chkPosting.Checked = False

                    chkPPn.Checked = False
                    lblTotal.Text = "0.00"
                    lblPPn.Text = "0.00"
                    lblKetPPn.Text = Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)

                    initField()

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
            End If
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing

        ' DataBind runs before the grid reload so UpdateViewGridReturRsp's own binding of the grid
        ' comes last.
        Me.Page.DataBind()
        UpdateViewGridReturRsp()

    End Sub

    ''' <summary>
    ''' Without a document number there is nothing stored to delete; otherwise the lines are removed
    ''' first and then the header.
    ''' </summary>
    Private Sub _deleteNoBukti()
        If Len(txtNoBukti.Text.Trim) = 0 Then
            Exit Sub
        End If

        _deleteAllRetur()

        Dim MyBusRules As New returBebasHd
        With MyBusRules
            .Nobukti = Trim(txtNoBukti.Text)
            ' The screen is reset only when the header delete reports success.
            If .Delete Then
                prepareScreen()
            End If
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
    End Sub

    ''' <summary>
    ''' Saves the return header: when txtNoBukti is empty a new number is generated and inserted,
    ''' otherwise the existing header is updated if found.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        ' When the "stlokasi" setting is "1", the warehouse and location status is checked for
        ' this transaction type before anything is written.
        If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim pjenTrans As String
            pjenTrans = "1030"
            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(pjenTrans))
        End If

        Dim pNoBukti As String = ""
        Dim pos As Integer = 1
        Dim MyBusRules As New returBebasHd
        Dim updVal As Boolean = False

        With MyBusRules
            .Nobukti = Trim(txtNoBukti.Text)
            ' Decided before a new number is generated; with an empty txtNoBukti the lookup finds
            ' nothing and the header is inserted.
            updVal = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)


            If Len(Trim(txtNoBukti.Text)) = 0 Then
                Dim myBusRulesObatJualRWI As New returBebasHd
                pNoBukti = .GenerateNumber(Date.Now).Value
                .Nobukti = Trim(pNoBukti)
            Else
                .Nobukti = Trim(txtNoBukti.Text)
            End If

            .Tgtrans = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
            .Kdgudang = Trim(txtKodeGudang.Text)
            .Kdlokasi = Trim(ddlLokasi.SelectedItem.Value)

            .BuktiRsp = Trim(txtNoResep.Text)

            .PPn = chkPPn.Checked
            ' The PPN rate stored is the current "ppnjual" setting, not the rate shown on screen.
            .FPPn = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
            ' The header is always stored unposted here; posting is a separate step through
            ' History when fposting is True.
            .Posting = False

            .Updater = LoggedOnUserID
            .Lupdate1 = Date.Now

            .Tipe = "1"

            .KdAlsRetur = Trim(ddlAlsRetur.SelectedItem.Value)
            .KdJenisRetur = Trim(ddlJenisRetur.SelectedItem.Value)

            If updVal Then
                .Update()

            Else
                .Insert()
            End If

            ' Posting runs after the insert or update so History works on the saved header.
            If fposting Then
                Dim myHistory As New History
                myHistory.DoPosting(transType.returBebas, Trim(.Nobukti.Value))
            End If

        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing

        ' Reopening fills txtNoBukti with the generated number, which AddNewRetur and SalinRetur
        ' then read right after calling _save.
        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, pNoBukti)

    End Sub

    ''' <summary>
    ''' Unposting needs a document number; History receives the doctor code and, when it reports
    ''' success, the document is reloaded so the screen returns to editable mode.
    ''' </summary>
    Private Sub _Void()
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        If Len(txtNoBukti.Text.Trim) = 0 Then
            Exit Sub
        End If
        Dim myHistory As New History
        myHistory.KdDokter = Trim(txtKodeDokter.Text)
        If myHistory.DoUnposting(transType.unpostingReturBebas, Trim(txtNoBukti.Text)) Then
            _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End If
    End Sub

    ''' <summary>
    ''' Writes one return line from the add-row form; _save runs first so the header exists and
    ''' txtNoBukti holds its number.
    ''' </summary>
    Private Sub AddNewRetur(Optional ByVal bposting As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        _save()

        Dim myBusrulesreturDt As New returBebasDt
        Dim isSuccess As Boolean = False
        Dim lrecordfound As Boolean = False
        With myBusrulesreturDt
            .Nobukti = Trim(txtNoBukti.Text)
            ' An empty counter means a new line; otherwise the line is looked up by document
            ' number and counter to choose update or insert.
            If Len(Trim(txtCounter.Text)) = 0 Then
                lrecordfound = False
            Else
                .Nobukti = Trim(txtNoBukti.Text)
                .Counter = New SqlGuid(Trim(txtCounter.Text))
                lrecordfound = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If
            .Nobukti = Trim(txtNoBukti.Text)

            If Len(txtCounter.Text.ToString().Trim()) > 0 Then
                .Counter = New SqlGuid(Trim(txtCounter.Text))
            End If

            .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)

            Dim jumlahObat, hargaObatJual, selisihObat, diskonRp, diskonSelisihRp, totalDiskonRp, diskonPc As Double
            Dim embalaceR As Double
            Dim embalaceO As Double
            Dim jumlahUangR As Double

            jumlahObat = CType(AddNewRow_txtJumlahObat.Text, Double)
            hargaObatJual = CType(AddNewRow_txtHarga.Text, Double)
            selisihObat = CType(AddNewRow_txtSelisih.Text, Double)
            diskonPc = CType(AddNewRow_txtDiskon.Text, Double)
            embalaceR = CType(AddNewRow_txtEmbalaceR.Text, Double)
            embalaceO = CType(AddNewRow_txtEmbalaceO.Text, Double)
            ' Discount is the full amount less the discounted amount, each passed through pbulat;
            ' example: qty 2, price 1,000, discount 10 gives pbulat(2000, 50) minus pbulat(1800,
            ' 50).
            diskonRp = CommonFunction.pbulat(jumlahObat * hargaObatJual, 50) - CommonFunction.pbulat(jumlahObat * hargaObatJual * (1 - diskonPc / 100), 50)
            ' The price difference gets the same discount rule, and both parts are summed into
            ' DiskonRp.
            diskonSelisihRp = CommonFunction.pbulat(jumlahObat * selisihObat, 50) - CommonFunction.pbulat(jumlahObat * selisihObat * (1 - diskonPc / 100), 50)
            totalDiskonRp = diskonRp + diskonSelisihRp

            .QtySatuan = jumlahObat
            .Satuan = Trim(AddNewRow_Satuan.Text)
            .Expired = CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy")
            .Posting = bposting
            .HargaJual = hargaObatJual
            .Selisih = selisihObat
            .BuktiRsp = Trim(txtNoResep.Text)
            .EmbalaceR = embalaceR
            .EmbalaceO = embalaceO
            .DiskonPc = diskonPc
            .DiskonRp = totalDiskonRp

            ' Stores the chosen uang R code and its configured amount; with no selection the code
            ' is empty and the amount 0.
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                jumlahUangR = 0
                .KdUangR = String.Empty
            Else
                .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                Dim uangrcode As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                If uangrcode = "01" Then
                    jumlahUangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                ElseIf uangrcode = "02" Then
                    jumlahUangR = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                ElseIf uangrcode = "03" Then
                    jumlahUangR = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                End If
            End If
            .UangR = jumlahUangR


            ' Line total is discounted price plus discounted difference, each through pbulat, plus
            ' both packing charges and uang R; example: qty 2, price 1,000, difference 0, discount
            ' 10, charges 0 gives pbulat(1800, 50).
            Dim jml As Double : jml = CommonFunction.pbulat(jumlahObat * hargaObatJual * (1 - diskonPc / 100), 50) + CommonFunction.pbulat(jumlahObat * selisihObat * (1 - diskonPc / 100), 50) + embalaceR + embalaceO + jumlahUangR
            .Jumlah = jml

            ' An update keeps the edited line's counter; the edit form is hidden after updating,
            ' while an insert leaves it open for the next line.
            If lrecordfound Then
                .Counter = New SqlGuid(txtCounter.Text)
                isSuccess = .Update

                CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            Else
                isSuccess = .Insert
            End If
            ' After a successful write the grid and totals are reloaded and the form is cleared
            ' for the next line.
            If isSuccess Then
                UpdateViewGridReturRsp()
                clearAddNewRow()
            End If

        End With
        myBusrulesreturDt.Dispose()
        myBusrulesreturDt = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the line identified by the document number and the counter in txtCounter, then
    ''' clears the form and reloads the grid and totals.
    ''' </summary>
    Private Sub _deleteRetur(ByVal ItemID As String)
        If Len(Trim(txtNoBukti.Text)) = 0 Then Exit Sub
        Dim MyBusRules As New returBebasDt
        With MyBusRules
            .Nobukti = Trim(txtNoBukti.Text)
            .Counter = New SqlGuid(Trim(txtCounter.Text))
            .Delete()
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
        clearAddNewRow()
        UpdateViewGridReturRsp()
    End Sub

    ''' <summary>
    ''' Removes every line of the document in one call; used before the header itself is deleted.
    ''' </summary>
    Private Sub _deleteAllRetur()
        If Len(Trim(txtNoBukti.Text)) = 0 Then Exit Sub
        Dim MyBusRules As New returBebasDt
        With MyBusRules
            .Nobukti = Trim(txtNoBukti.Text)
            .DeleteByNoBukti()
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
    End Sub

    ''' <summary>
    ''' Loads the document's lines, adds a subtotal column equal to each line's jumlah, sums them
    ''' into lblTotal, binds the grid and keeps the view in session for sorting.
    ''' </summary>
    Private Sub UpdateViewGridReturRsp()
        Dim myBusRulesreturDt As New returBebasDt
        Dim dtshow As DataTable
        Dim jumlah As Double
        Dim totaljmlhobat As Double

        jumlah = 0 : totaljmlhobat = 0

        With myBusRulesreturDt
            .Nobukti = Trim(txtNoBukti.Text)
            dtshow = .SelectByNoBukti
        End With
        myBusRulesreturDt.Dispose()
        myBusRulesreturDt = Nothing

        dtshow.Columns.Add("subtotal", GetType(Decimal))

        Dim drc As DataRow() = dtshow.Select()
        If drc.Length > 0 Then
            For i As Integer = 1 To drc.Length Step 1
                ' Example: lines with jumlah 1,800 and 2,000 give lblTotal 3,800.00.
                jumlah = drc(i - 1)("jumlah")
                totaljmlhobat = totaljmlhobat + jumlah
                drc(i - 1)("subtotal") = jumlah
            Next i
        End If

        lblTotal.Text = Format(totaljmlhobat, "#,##0.00")

        gridReturResep.DataSource = dtshow.DefaultView
        gridReturResep.DataBind()
        ' The sort handlers rebind from this session view instead of querying again, so it must be
        ' refreshed on every reload.
        Session("DictatedDV") = dtshow.DefaultView

        ' hitungTotal reads lblTotal, so it must run after the total is written above.
        hitungTotal()

    End Sub

    ''' <summary>
    ''' Shows the warehouse name for the code in txtKodeGudang, or blank when the code is not found.
    ''' </summary>
    Private Sub _OpenGudang()
        Dim MyBusRules As New gudang
        With MyBusRules
            .KdGudang = Trim(txtKodeGudang.Text)
            If (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
    End Sub

    ''' <summary>
    ''' Shows the doctor name for txtKodeDokter, or blank when not found.
    ''' </summary>
    Private Sub _OpenDokter()
        Dim MyBusRules As New Dokter
        With MyBusRules
            .Kode = Trim(txtKodeDokter.Text)
            If (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                lblNamaDokter.Text = Trim(.Nama.Value)
            Else
                lblNamaDokter.Text = String.Empty
            End If
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
    End Sub

    ''' <summary>
    ''' Loads the prescription header used by returns; an empty number does nothing, and an unknown
    ''' number resets the whole screen through prepareScreen.
    ''' </summary>
    Private Sub _OpenResep()

        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If

        Dim MyBusRules As New resepBebasHd
        With MyBusRules
            .Noresep = Trim(txtNoResep.Text)

            If (.SelectOne_ForRetur(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                chkObatBebas.Checked = .ObatBebas.Value
                txtKodeDokter.Text = Trim(.Dokter.Value)
                txtDokterLuar.Text = Trim(.Dokterluar.Value)
                ' PPN flag and rate are taken from the prescription so the return's tax matches
                ' the sale.
                chkPPn.Checked = .PPn.Value
                lblKetPPn.Text = .FPPn.Value.ToString
                txtKodeGudang.Text = Trim(.Kdgudang.Value)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                CommonFunction.SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                lbtnNamaPasien.Text = .Nama.Value
                lbtnAlamat.Text = .Alamat.Value
                lbtnTglLahir.Text = Format(.Tgllahir.Value, "dd-MM-yyyy")
                lbtnNamaPasienInfo.Text = .Nama.Value
            Else
                prepareScreen()
            End If
        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing

    End Sub

    ''' <summary>
    ''' Puts the billed quantity of the prescription line with the same counter into
    ''' AddNewRow_QtyResep, or 0.00 when no such line exists.
    ''' </summary>
    Private Sub _CekQtyResep(ByVal counter As String)
        Dim MyBusRules As New resepBebasDt
        With MyBusRules

            .Noresep = Trim(txtNoResep.Text)
            .Counter = New SqlGuid(Trim(counter))

            If (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                AddNewRow_QtyResep.Text = .QtyDitagih.Value.ToString
            Else
                AddNewRow_QtyResep.Text = "0.00"
            End If

        End With
        MyBusRules.Dispose()
        MyBusRules = Nothing
    End Sub

#End Region

#Region "Salin Retur"

    ''' <summary>
    ''' Lists the prescription lines available for return; the sale type filter comes from
    ''' "jnjualobb" when the over-the-counter box is ticked and from "jnjualbbs" otherwise.
    ''' </summary>
    Private Sub UpdateViewGridSalinRetur()
        Dim myBusRulesreturDt As New resepBebasDt
        Dim dtshow As DataTable
        With myBusRulesreturDt
            .Noresep = Trim(txtNoResep.Text)
            If chkObatBebas.Checked Then
                .JnJual = Methods.GetSettingParameter("jnjualobb", HisConfiguration.AppId)
            Else
                .JnJual = Methods.GetSettingParameter("jnjualbbs", HisConfiguration.AppId)
            End If
            dtshow = .SelectForReturRsp()
        End With
        myBusRulesreturDt.Dispose()
        myBusRulesreturDt = Nothing
        gridSalinRetur.DataSource = dtshow.DefaultView
        gridSalinRetur.DataBind()
        ' Kept in its own session key so the copy grid sorts apart from the return grid.
        Session("DictatedDVSR") = dtshow.DefaultView
    End Sub

    ''' <summary>
    ''' Builds the in-memory table passed to InsertSalinRetur; ByRef replaces the caller's variable,
    ''' and column names and types match the values SalinRetur writes in each row.
    ''' </summary>
    Private Sub CreateTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable

        With tbl
            .Columns.Add("nobukti", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("qty", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("harga", Type.GetType("System.Double"))
            .Columns.Add("selisih", Type.GetType("System.Double"))
            .Columns.Add("diskonpc", Type.GetType("System.Double"))
            .Columns.Add("diskonrp", Type.GetType("System.Double"))
            .Columns.Add("expired", Type.GetType("System.DateTime"))
            .Columns.Add("posting", Type.GetType("System.Boolean"))
            .Columns.Add("noresep", Type.GetType("System.String"))
            .Columns.Add("qtykemasr", Type.GetType("System.Double"))
            .Columns.Add("embalacer", Type.GetType("System.Double"))
            .Columns.Add("kemasr", Type.GetType("System.String"))
            .Columns.Add("qtykemaso", Type.GetType("System.Double"))
            .Columns.Add("embalaceo", Type.GetType("System.Double"))
            .Columns.Add("kemaso", Type.GetType("System.String"))
            .Columns.Add("kduangr", Type.GetType("System.String"))
            .Columns.Add("uangr", Type.GetType("System.Double"))
            .Columns.Add("jumlah", Type.GetType("System.Double"))
        End With
    End Sub

    ''' <summary>
    ''' Copies the ticked prescription lines into the return: each row's amounts are worked out as
    ''' in AddNewRetur, collected in a table, then inserted in one call after the header is saved.
    ''' </summary>
    Private Sub SalinRetur()
        Dim tbl As DataTable
        Dim n As Integer = 0
        Dim strbuilder As New StringBuilder()
        Dim dgItem As DataGridItem
        CreateTmpTable(tbl)

        For Each dgItem In gridSalinRetur.Items
            Dim chk As CheckBox
            Dim lblCounter, lblKodeBarang, lblExpired, lblSatuan, lblNoResep, lblHarga, lblQtyKemasR, lblKemasR, lblQtyKemasO As Label, lblKemasO, lblKdUangR As Label
            Dim lblEmbalaceR, lblEmbalaceO, lblDiskonPc, lblSelisih, lblUangR As Label
            Dim qtyObat, diskonpc, diskonrp, diskonSelisih, totalDiskon, selisih, harga, uangR, embalaceR, embalaceO, jumlah As Double
            Dim txtQtyRetur As TextBox

            chk = CType(dgItem.FindControl("_chkPesan"), CheckBox)

            lblCounter = CType(dgItem.FindControl("_lblCounter"), Label)
            lblNoResep = CType(dgItem.FindControl("_lblNoResep"), Label)
            lblKodeBarang = CType(dgItem.FindControl("_lblKdBarang"), Label)
            txtQtyRetur = CType(dgItem.FindControl("txtQtyRetur"), TextBox)
            lblSatuan = CType(dgItem.FindControl("_lblSatuan"), Label)
            lblHarga = CType(dgItem.FindControl("_lblHarga"), Label)
            lblSelisih = CType(dgItem.FindControl("_lblSelisih"), Label)
            lblDiskonPC = CType(dgItem.FindControl("_lblDiskonPc"), Label)
            lblExpired = CType(dgItem.FindControl("_lblExpired"), Label)
            lblQtyKemasR = CType(dgItem.FindControl("_lblQtyKemasR"), Label)
            lblKemasR = CType(dgItem.FindControl("_lblKemasR"), Label)
            lblEmbalaceR = CType(dgItem.FindControl("_lblEmbalaceR"), Label)
            lblQtyKemasO = CType(dgItem.FindControl("_lblQtyKemasO"), Label)
            lblKemasO = CType(dgItem.FindControl("_lblKemasO"), Label)
            lblEmbalaceO = CType(dgItem.FindControl("_lblEmbalaceO"), Label)
            lblKdUangR = CType(dgItem.FindControl("_lblKdUangR"), Label)
            lblUangR = CType(dgItem.FindControl("_lblUangR"), Label)


            ' Unticked rows are skipped entirely, so their quantity boxes are never parsed.
            If chk.Checked Then
                n += 1
                Dim rowDB As DataRow
                rowDB = tbl.NewRow()
                rowDB("nobukti") = Trim(txtNoBukti.Text)
                rowDB("kdbarang") = Trim(lblKodeBarang.Text)
                rowDB("counter") = Trim(lblCounter.Text)

                qtyObat = CType(Trim(txtQtyRetur.Text), Double)
                harga = CType(Trim(lblHarga.Text), Double)
                selisih = CType(Trim(lblSelisih.Text), Double)
                diskonPc = CType(Trim(lblDiskonPc.Text), Double)
                embalaceR = CType(Trim(lblEmbalaceR.Text), Double)
                embalaceO = CType(Trim(lblEmbalaceO.Text), Double)
                uangR = CType(Trim(lblUangR.Text), Double)

                ' Same discount and total rules as AddNewRetur, using the return quantity typed in
                ' the row and that row's own uang R amount.
                diskonrp = CommonFunction.pbulat(qtyObat * harga, 50) - CommonFunction.pbulat(qtyObat * harga * (1 - diskonPC / 100), 50)
                diskonSelisih = CommonFunction.pbulat(qtyObat * selisih, 50) - CommonFunction.pbulat(qtyObat * selisih * (1 - diskonPC / 100), 50)
                totalDiskon = diskonrp + diskonSelisih

                jumlah = CommonFunction.pbulat(qtyObat * harga * (1 - diskonPc / 100), 50) + CommonFunction.pbulat(qtyObat * selisih * (1 - diskonPC / 100), 50) + embalaceR + embalaceO + uangR
                ' Rows processed before a zero-quantity row are dropped too, because the exception
                ' ends the copy before anything is saved.
                If qtyObat = 0 Then
                    Throw New Exception("Qty Retur harus lebih dari 0 !")
                End If
                rowDB("qty") = qtyObat
                rowDB("satuan") = Trim(lblSatuan.Text)
                rowDB("harga") = harga
                rowDB("selisih") = selisih
                rowDB("diskonpc") = diskonPc
                rowDB("diskonrp") = totalDiskon
                rowDB("expired") = CommonFunction.CDate(lblExpired.Text, "dd-MM-yyyy")
                rowDB("posting") = False
                rowDB("noresep") = Trim(lblNoResep.Text)
                rowDB("qtykemasr") = CDbl(Trim(lblQtyKemasR.Text))
                rowDB("embalacer") = embalaceR
                rowDB("kemasr") = Trim(lblKemasR.Text)
                rowDB("qtykemaso") = CDbl(Trim(lblQtyKemasO.Text))
                rowDB("embalaceo") = embalaceO
                rowDB("kemaso") = Trim(lblKemasO.Text)
                rowDB("uangr") = uangR
                rowDB("kduangr") = Trim(lblKdUangR.Text)
                rowDB("jumlah") = jumlah
                tbl.Rows.Add(rowDB)
            End If
        Next

        ' With no ticked row nothing is saved and the copy panel stays open.
        If n = 0 Then
            Throw New Exception("Anda belum memilih Resep yang akan diretur !")
        End If

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        CommonFunction.ShowPanel(panelSalinRetur, False)

        ' The header must exist before its lines are inserted, so _save runs first.
        _save()

        Dim myBusrulesreturDt As New returBebasDt
        myBusrulesreturDt.InsertSalinRetur(tbl, Date.Now, LoggedOnUserID, Trim(txtNoBukti.Text))

        myBusrulesreturDt.Dispose()
        myBusrulesreturDt = Nothing

        UpdateViewGridReturRsp()

    End Sub

    ''' <summary>
    ''' A new column sorts ascending; clicking the same column again flips between ascending and
    ''' descending.
    ''' </summary>
    Private Sub gridReturResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReturResep.SortCommand
        Dim strSortExp As String = CType(Session("SortExp"), String)
        Dim strSortDir As String = CType(Session("SortDir"), String)
        If strSortExp <> e.SortExpression Then
            strSortExp = e.SortExpression
            strSortDir = "asc"
        Else
            If strSortDir = "asc" Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If
        End If
        Session("SortExp") = strSortExp
        Session("SortDir") = strSortDir
        BindDataGrid(strSortExp & " " & strSortDir, "RTR")
    End Sub

    ''' <summary>
    ''' Rebinds a grid from its view kept in session: "RTR" picks the return grid, "SR" the copy
    ''' grid; an empty expression keeps the current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "RTR" Then
            Dim dvDictated As DataView
            dvDictated = CType(Session("DictatedDV"), DataView)
            If (sortExpression.Length > 0) Then
                dvDictated.Sort = sortExpression
                Session("DictatedDV") = dvDictated
            End If
            gridReturResep.DataSource = dvDictated
            gridReturResep.DataBind()
        ElseIf grid = "SR" Then
            Dim dvDictated As DataView
            dvDictated = CType(Session("DictatedDVSR"), DataView)
            If (sortExpression.Length > 0) Then
                dvDictated.Sort = sortExpression
                Session("DictatedDVSR") = dvDictated
            End If
            gridSalinRetur.DataSource = dvDictated
            gridSalinRetur.DataBind()
        End If
    End Sub

    Private Sub gridSalinRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridSalinRetur.SortCommand
        Dim strSortExp As String = CType(Session("SortExp"), String)
        Dim strSortDir As String = CType(Session("SortDir"), String)
        If strSortExp <> e.SortExpression Then
            strSortExp = e.SortExpression
            strSortDir = "asc"
        Else
            If strSortDir = "asc" Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If
        End If
        Session("SortExp") = strSortExp
        Session("SortDir") = strSortDir
        BindDataGrid(strSortExp & " " & strSortDir, "SR")
    End Sub

#End Region

    Protected WithEvents btnRightPanelPrint As ImageButton

    ''' <summary>
    ''' For the return printout option, builds the report with the document number as its parameter
    ''' and writes the preview output from UrlPrintPreview into the response.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(sender As Object, e As ImageClickEventArgs) Handles btnRightPanelPrint.Click

        Select Case rdbCetakan.SelectedValue
            Case "ctkCetakRetur"
                Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport()
                With myReport
                    .ReportCode = "89042"
                    .AddParameters(txtNoBukti.Text.Trim(), False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
        End Select
    End Sub


    Protected WithEvents rdbCetakan As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtJmlLabel As TextBox
End Class
End Namespace
