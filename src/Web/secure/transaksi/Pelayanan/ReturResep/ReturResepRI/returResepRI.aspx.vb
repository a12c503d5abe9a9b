' Runs an inpatient prescription return screen: a header (returResepRiHD) with detail lines
' (returResepRiDT), added one at a time or copied in bulk from the registration's prescription
' lines, then approved (posted) or unposted through History. Most change paths go through _save,
' which inserts or updates the header and then reloads it with _Open, so the page's text boxes,
' above all txtNoBukti, are the shared state every later step reads. UpdateViewGridReturRsp
' recomputes line subtotals and totals from the stored lines and keeps the view in session for
' sorting. A posted transaction is locked: each change path checks IsPosting first, and the
' toolbar and the grid's edit columns are hidden. When the IsOrderBecomeWorkList setting is on and
' a job order number is present, posting, deleting and unposting also update the WorkList record.
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRI
    Partial Public Class returResepRI
        Inherits PageBase

#Region " Private "

        ''' <summary>
        ''' Registration number from the "id" query string, read on the first load only; page fields
        ''' start fresh on each request, so on postbacks this is back to String.Empty and
        ''' prepareScreen copies that into txtNoReg.
        ''' </summary>
        Private _noreg As String = String.Empty
        ''' <summary>
        ''' Key passed to the access check in Page_Load and to AllowEdit and AllowDelete, which
        ''' decide which toolbar buttons are shown.
        ''' </summary>
        Private MODULE_ID As String = "85001" 'Retur Resep Rawat inap
        ''' <summary>
        ''' Empty at the start of every request, so prepareScreen always fills it from the gdri
        ''' setting before showing the warehouse.
        ''' </summary>
        Private _kdgudang As String = String.Empty
        Private _kdlokasi As String = String.Empty
        ''' <summary>
        ''' Inpatient proof number and job order number from the "nb" and "no" query strings; only
        ''' ReadQueryString sets them, on the first load, and prepareScreen copies them into
        ''' txtNoBuktiRI and txtNoJO.
        ''' </summary>
        Private _nobuktiRI As String
        Private _noJO As String

#End Region

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' jsSearchSendRequest
            Dim sb As StringBuilder = New StringBuilder
            Dim myvar As New SetVar
            Dim tmp_boleh As Boolean

            ' The client variable urlasli points the registration picker either at the by-order
            ' selection page or at the plain registration selection page, chosen by the FM_
            ' setting IsReturRspRIByOrder; CType throws if that setting text is not a Boolean.
            sb.Append("<script language=JavaScript> " & Environment.NewLine)
            tmp_boleh = CType(myvar.GetValue("IsReturRspRIByOrder", "FM_").Trim, Boolean)
            If tmp_boleh Then
                sb.Append("var urlasli = '" & UrlBase & "/secure/transaksi/Pelayanan/ReturResep/ReturResepRI/returResepRI_selRegByOrder.aspx';" & Environment.NewLine)
            Else
                sb.Append("var urlasli = '" & UrlBase & "/secure/transaksi/Pelayanan/ReturResep/ReturResepRI/returResepRiSelReg.aspx';" & Environment.NewLine)
            End If
            sb.Append("<")
            sb.Append("/")
            sb.Append("script>")

            ' Registered under the key OpenRegistrasi only once, so a second registration in the
            ' same request is skipped.
            If Not Page.IsClientScriptBlockRegistered("OpenRegistrasi") Then
                Page.RegisterClientScriptBlock("OpenRegistrasi", sb.ToString)
            End If

            Dim hasQueryString As Boolean

            ' Access is checked on every request, postbacks included.
            If Not Me(MODULE_ID) Then
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            End If
            ' First load only: the header panel is shown, the add-row and copy panels are hidden,
            ' and each lookup link gets a client dialog that is given the ClientID of its text
            ' box.
            If Not IsPostBack Then
                CommonFunction.ShowPanel(panelHeader, True)
                CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
                CommonFunction.ShowPanel(panelSalinRetur, False)
                hasQueryString = ReadQueryString()

                setToolbarVisibleButton()

                lbtnNoBukti.Attributes.Add("OnClick", "ShowDialogReturRspRi('" & txtNoBukti.ClientID & "');")
                lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRInap('" & txtNoResep.ClientID & "');")
                lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
                lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" & AddNewRow_txtKodeBarang.ClientID & "');")
                ' The onclick handlers return the client function's result, so a false answer
                ' cancels the postback.
                btnSaveRetur.Attributes.Add("onclick", "return konfirmasi()")
                btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")
                CommonFunction.SetDropDownLisToStdData(ddlAlsRetur, "FM_ALSRETUR", True)
                CommonFunction.SetDropDownLisToStdData(ddlJenisRetur, "FM_JENISRETUR", True)

                If hasQueryString Then   'jika ada query string, maka retur dari e-hospital
                    ' Both branches run prepareScreen; with a query string, its values are then
                    ' written again trimmed and the patient banner is refreshed for that
                    ' registration and job order.
                    prepareScreen()
                    txtNoBuktiRI.Text = _nobuktiRI.Trim
                    txtNoJO.Text = _noJO.Trim.Trim
                    txtNoReg.Text = _noreg.Trim

                    PatientBanner.RegistrationNo = txtNoReg.Text.Trim
                    PatientBanner.AppID = "RI_"
                    PatientBanner.JobOrderNo = txtNoJO.Text.Trim
                    PatientBanner.GetPatientBannerInformation()
                Else
                    prepareScreen()
                End If
                Me.DataBind()
            End If
        End Sub

#Region " Item Grid Ala ItemSetup"

        ''' <summary>
        ''' Adds a client confirmation to each row's delete button; a false answer from
        ''' dlgDeleteRecordInGrid stops the __delete command from posting back.
        ''' </summary>
        Private Sub gridReturResep_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReturResep.ItemCreated
            Dim btn As ImageButton
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    btn = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                    If Not btn Is Nothing Then
                        btn.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Every branch first asks IsPosting; for a posted transaction it shows a message and
        ''' reloads with _Open, which hides the edit columns and locks the toolbar.
        ''' </summary>
        Private Sub gridReturResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridReturResep.ItemCommand
            Debug.WriteLine(e.CommandName)
            Select Case e.CommandName
                Case "_AddNewRow"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If
                    CommonFunction.ShowPanel(panelReturRspAddNewRow, True)
                    clearAddNewRow()
                ' Deletion goes by transaction number plus the row's Guid data key, which is
                ' written to txtCounter here because _deleteRetur reads the counter from that box.
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If
                    Dim LblItemCode As Label
                    LblItemCode = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    txtCounter.Text = CType(gridReturResep.DataKeys(e.Item.ItemIndex), Guid).ToString
                    If Not LblItemCode Is Nothing Then
                        _deleteRetur(LblItemCode.Text)
                    End If
                ' Copies the row's labels into the add-row form; txtCounter keeps the row's
                ' counter so that btnAddNewRow updates this line instead of inserting a new one,
                ' and the item code box is disabled so the item cannot change while editing.
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If
                    clearAddNewRow()
                    CommonFunction.ShowPanel(panelReturRspAddNewRow, True)
                    Dim LblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                    Dim LblItemCode As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    Dim Lblexp As Label = CType(e.Item.FindControl("_lblExpired"), Label)
                    Dim LblItemName As Label = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    Dim LblQty As Label = CType(e.Item.FindControl("_lblQtySatuan"), Label)
                    Dim LblSatuan As Label = CType(e.Item.FindControl("_lblSatuanObat"), Label)
                    Dim LblHrgJl As Label = CType(e.Item.FindControl("_lblHarga"), Label)
                    Dim LblSelisih As Label = CType(e.Item.FindControl("_lblSelisih"), Label)
                    Dim LblSt As Label = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    Dim lbldiskon As Label = CType(e.Item.FindControl("_lblDiskonPc"), Label)
                    Dim LblMbR As Label = CType(e.Item.FindControl("_lblEmbalaceR"), Label)
                    Dim LblMbO As Label = CType(e.Item.FindControl("_lblEmbalaceO"), Label)
                    Dim Lblkduangr As Label = CType(e.Item.FindControl("_lblKdUangR"), Label)
                    Dim LblUangR As Label = CType(e.Item.FindControl("_lblUangR"), Label)
                    Dim LblNoBuktiRsp As Label = CType(e.Item.FindControl("_lblBuktiRsp"), Label)

                    txtCounter.Text = Trim(LblCounter.Text)
                    ' This also overwrites the header's prescription number box with the number on
                    ' the selected line.
                    txtNoResep.Text = Trim(LblNoBuktiRsp.Text)
                    AddNewRow_txtKodeBarang.Text = Trim(LblItemCode.Text)
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_TglExpired.Text = Trim(Lblexp.Text)
                    AddNewRow_lblNamaBarang.Text = Trim(LblItemName.Text)
                    AddNewRow_txtJumlahObat.Text = Trim(LblQty.Text)
                    AddNewRow_Satuan.Text = Trim(LblSatuan.Text)
                    AddNewRow_txtHarga.Text = Trim(LblHrgJl.Text)
                    AddNewRow_txtSelisih.Text = Trim(LblSelisih.Text)
                    AddNewRow_txtDiskon.Text = Trim(lbldiskon.Text)
                    AddNewRow_txtEmbalaceR.Text = Trim(LblMbR.Text)
                    AddNewRow_txtEmbalaceO.Text = Trim(LblMbO.Text)
                    CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(Lblkduangr.Text))
                    ' Same lookup as hitungUangR: the shown amount comes from the current settings
                    ' for the selected code, not from the row's _lblUangR value.
                    Dim nil As Double = 0
                    If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                        nil = 0
                    Else
                        If Trim(lblKodePerusahaan.Text) = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                            nil = 0
                        Else
                            Dim tmptrim As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                            Select Case tmptrim
                                Case "01"
                                    nil = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                                Case "02"
                                    nil = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                                Case "03"
                                    nil = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                            End Select
                        End If
                    End If
                    AddNewRow_lblUangR.Text = CStr(nil)
                    AddNewRow_txtTotal.Text = Trim(LblSt.Text)


            End Select
        End Sub

        ''' <summary>
        ''' Runs only after page validation. For a line with a counter, the return quantity must not
        ''' exceed QtyDitagih of the prescription line with that counter; for example 5 against 3
        ''' throws "Jumlah Retur melebihi jumlah penjualan (3) !". When no prescription line is
        ''' found the limit is 0.00, so any positive quantity throws. A new line with a blank
        ''' counter skips this check.
        ''' </summary>
        Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            If Len(Trim(txtCounter.Text)) > 0 Then
                _CekQtyResep(Trim(txtCounter.Text))
                ' CDbl throws when a box does not hold a number.
                Dim j1retur As Double = CDbl(AddNewRow_txtJumlahObat.Text)
                Dim j2resep As Double = CDbl(AddNewRow_QtyResep.Text)
                If j1retur > j2resep Then
                    Throw New Exception("Jumlah Retur melebihi jumlah penjualan (" & j2resep & ") !")
                End If
            End If
            ' AddNewRetur saves the header first and then inserts or updates the line.
            AddNewRetur()
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
        End Sub

        ''' <summary>
        ''' Closes the add-row form and resets it, so a half-entered line is dropped.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            clearAddNewRow()
        End Sub

        ''' <summary>
        ''' A new prescription number reloads registration, doctor and warehouse details through
        ''' GetKeterangan.
        ''' </summary>
        Private Sub txtNoResep_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
            GetKeterangan()
        End Sub

        ''' <summary>
        ''' Typing or picking a transaction number loads it; an unknown number resets the form but
        ''' keeps the typed number.
        ''' </summary>
        Private Sub txtNoBukti_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
            _Open(DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ''' <summary>
        ''' The location list depends on the warehouse, so it is cleared and refilled before the
        ''' warehouse name is looked up.
        ''' </summary>
        Private Sub txtKodeGudang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
            ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
            _OpenGudang()
        End Sub

        ''' <summary>
        ''' Opens the copy panel listing the registration's prescription lines; this is refused for
        ''' a posted transaction, because the copied lines would be added to it.
        ''' </summary>
        Private Sub btnSalinRetur_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalinRetur.Click
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            If IsPosting() Then
                CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah.")
                _Open(DRAVANIXRecStatus.CurrentRecord)
                Exit Sub
            End If

            CommonFunction.ShowPanel(panelHeader, False)
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, True)
            UpdateViewGridSalinRetur()
        End Sub

        ''' <summary>
        ''' SalinRetur throws if no line is checked or a checked line has zero quantity, and nothing
        ''' is saved in those cases.
        ''' </summary>
        Private Sub btnSaveRetur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveRetur.Click
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            SalinRetur()    'call _save & createretur
        End Sub

        ''' <summary>
        ''' Returns to the header panel without writing anything from the copy grid.
        ''' </summary>
        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, False)
        End Sub

        ''' <summary>
        ''' Gives each row's checkbox a client handler; the cast expects every data row to carry a
        ''' _chkPesan control.
        ''' </summary>
        Private Sub gridSalinRetur_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinRetur.ItemCreated
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim chk As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
                chk.Attributes.Add("OnClick", "javascript:colorRow(this);")
            End If
        End Sub

        ''' <summary>
        ''' Recomputes the shown amount whenever the embalace code changes.
        ''' </summary>
        Private Sub AddNewRow_ddlUangR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlUangR.SelectedIndexChanged
            hitungUangR()
        End Sub

        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged

        End Sub

        ''' <summary>
        ''' Both this button and the toolbar's Void go through _Void.
        ''' </summary>
        Private Sub btnUnposting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
            _Void()
        End Sub


#End Region

#Region " item grid ala order"
        ''' <summary>
        ''' Column header clicks: a new column starts ascending, and a repeat click on the same
        ''' column flips the direction; for example, "kdbarang" clicked twice gives "kdbarang asc"
        ''' and then "kdbarang desc".
        ''' </summary>
        Private Sub gridSalinRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridSalinRetur.SortCommand
            Dim strSortExp, strSortDir As String
            strSortExp = CType(Session("SortExp"), String)
            strSortDir = CType(Session("SortDir"), String)

            'Perform sorting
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
            ' Both grids' sort handlers share the SortExp and SortDir session keys, so the
            ' direction toggles against the last column sorted on either grid.
            Session("SortExp") = strSortExp
            Session("SortDir") = strSortDir
            'Perform grid refresh (see BindDataGrid below)
            BindDataGrid(strSortExp & " " & strSortDir, "SR")
        End Sub

        Private Sub gridReturResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReturResep.SortCommand
            Dim strSortExp, strSortDir As String
            strSortExp = CType(Session("SortExp"), String)
            strSortDir = CType(Session("SortDir"), String)

            'Perform sorting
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
            'Perform grid refresh (see BindDataGrid below)
            BindDataGrid(strSortExp & " " & strSortDir, "RR")
        End Sub

        ''' <summary>
        ''' The grid argument selects the view: "RR" binds the return lines from DictatedDV, "SR"
        ''' binds the copy list from DictatedDVSR, and any other value binds nothing. An empty sort
        ''' expression keeps the stored order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
            Dim dv As DataView

            ' Retrieve dictated dataview from cache and set sort expression
            If grid = "RR" Then
                ' The stored view is gone when the session ends, so it is rebuilt first (for SR by
                ' UpdateViewGridSalinRetur).
                dv = CType(Session("DictatedDV"), DataView)
                If dv Is Nothing Then
                    UpdateViewGridReturRsp()
                    dv = CType(Session("DictatedDV"), DataView)
                End If
                ' The sorted view is written back, so later binds keep this order.
                If sortExpression.Length > 0 Then
                    dv.Sort = sortExpression
                    Session("DictatedDV") = dv
                End If

                ' Set grid DataSource and bind
                gridReturResep.DataSource = dv
                gridReturResep.DataBind()
            ElseIf grid = "SR" Then
                Dim dvsr As DataView

                'retrieve dictated dataview from cache and set sort expression
                dvsr = CType(Session("DictatedDVSR"), DataView)
                If dvsr Is Nothing Then
                    UpdateViewGridSalinRetur()
                    dvsr = CType(Session("DictatedDVSR"), DataView)
                End If
                If sortExpression.Length > 0 Then
                    dvsr.Sort = sortExpression
                    Session("DictatedDVSR") = dvsr
                End If
                gridSalinRetur.DataSource = dvsr
                gridSalinRetur.DataBind()
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Only the ctkCetakRetur choice prints: report code 89039 with the transaction number as
        ''' its one parameter, and the result of UrlPrintPreview is written into the response.
        ''' </summary>
        Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
            Select Case rdbCetakan.SelectedValue
                Case "ctkCetakRetur"
                    Dim myRpt As New DRAVANIX.Common.BussinessRules.MyReport
                    With myRpt
                        .ReportCode = "89039"
                        .AddParameters(txtNoBukti.Text.Trim, False)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myRpt.Dispose()
                    myRpt = Nothing
            End Select

        End Sub

#Region "Private Method"
        ''' <summary>
        ''' Approve and Save follow edit rights, and Delete follows delete rights. Void and Print
        ''' are always hidden here; Void appears only for a posted transaction (see _Open and
        ''' _setToolbarVisibleButtonAfterPosting).
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID)
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID)
                .VisibleButton(CSSToolbarItem.tidDelete) = AllowDelete(MODULE_ID)
            End With
        End Sub

        ''' <summary>
        ''' Approve and Save both refuse a posted transaction and an empty detail grid, and Approve
        ''' then saves with posting. Delete removes the lines and the header before resetting the
        ''' screen. Next and Previous clear the add-row form and move from the current number.
        ''' </summary>
        Private Sub CSSToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidApprove
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                        _setToolbarVisibleButtonAfterPosting()
                        Exit Sub
                    End If
                    If gridReturResep.Items.Count <= 0 Then
                        CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                        Exit Sub
                    End If
                    _save(True)
                Case CSSToolbarItem.tidVoid
                    _Void()
                Case CSSToolbarItem.tidDelete
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus")
                        _setToolbarVisibleButtonAfterPosting()
                        Exit Sub
                    End If
                    ' _deleteNoBukti already resets the screen after a successful delete; this
                    ' call resets it in either case.
                    _deleteNoBukti()
                    prepareScreen()
                Case CSSToolbarItem.tidNew
                    prepareScreen()
                Case CSSToolbarItem.tidNext
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.NextRecord)
                Case CSSToolbarItem.tidPrevious
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.PreviousRecord)
                Case CSSToolbarItem.tidSave
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        _Open(DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If
                    If gridReturResep.Items.Count <= 0 Then
                        CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                        Exit Sub
                    End If
                    _save(False)
            End Select
        End Sub

        ''' <summary>
        ''' True only when "id" is non-empty; Len of a missing value is 0, so an absent id counts as
        ''' no query string.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            _noreg = Request.QueryString("id")
            _nobuktiRI = Request.QueryString("nb")
            _noJO = Request.QueryString("no")
            Return Len(_noreg) > 0
        End Function
        ''' <summary>
        ''' Payment place list: "0" for RAWAT INAP and "1" for FARMASI. _save stores CBool of this
        ''' value in byrfm, and _Open maps byrfm back to "0" or "1".
        ''' </summary>
        Private Sub initField()
            ddlLokPemb.Items.Clear()
            ddlLokPemb.Items.Add(New System.Web.UI.WebControls.ListItem("RAWAT INAP", "0"))
            ddlLokPemb.Items.Add(New System.Web.UI.WebControls.ListItem("FARMASI", "1"))
            CommonFunction.SetDropDownLisToPoli(ddlPoliklinik, False)
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        End Sub
        ''' <summary>
        ''' Resets the screen for a new return. The warehouse comes from the gdri setting when
        ''' _kdgudang is blank, the date is today, and the registration and job order come from the
        ''' query string fields. When a job order is present and its WorkList row already holds a
        ''' transaction number, that return is opened instead of a blank form.
        ''' </summary>
        Private Sub prepareScreen()
            If _kdgudang.Trim.Length = 0 Then
                _kdgudang = Methods.GetSettingParameter("gdri", HisConfiguration.AppId)
            End If
            txtKodeGudang.Text = Trim(_kdgudang)
            _OpenGudang()

            txtNoBukti.Text = String.Empty
            txtNoResep.Text = String.Empty
            txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
            txtNoReg.Text = _noreg
            _OpenRegistrasiRI()

            chkPosting.Checked = False
            chkPPn.Checked = False

            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"
            lblPPn.Text = "0.00"
            lblKetPPn.Text = CStr(HisConfiguration.SetVar_PPn)
            initField()
            clearAddNewRow()
            ' txtNoBukti was cleared above, so the detail grid is rebound for an empty number.
            UpdateViewGridReturRsp()
            gridReturResep.Columns(0).Visible = True
            gridReturResep.Columns(1).Visible = True
            CommonFunction.ShowPanel(pnlPosting, False)
            setToolbarVisibleButton()
            btnSalinRetur.Enabled = True
            CommonFunction.SelectListItem(ddlAlsRetur, "00")
            CommonFunction.SelectListItem(ddlJenisRetur, "00")

            txtNoBuktiRI.Text = _nobuktiRI
            txtNoJO.Text = _noJO

            If Len(txtNoJO.Text.Trim) > 0 Then
                Dim wl As New WorkList
                With wl
                    .NoJO = txtNoJO.Text.Trim
                    ' A job order with no WorkList row, or one whose NoTransaksi is empty, leaves
                    ' the number blank for a new return.
                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        If Len(.NoTransaksi.Trim) > 0 Then
                            txtNoBukti.Text = .NoTransaksi.Trim
                            txtNoBukti_TextChanged(Nothing, Nothing)
                        Else
                            txtNoBukti.Text = String.Empty
                        End If
                    Else
                        txtNoBukti.Text = String.Empty
                    End If
                End With
                wl.Dispose()
                wl = Nothing
            End If

            PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            PatientBanner.AppID = "RI_"
            PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            PatientBanner.GetPatientBannerInformation()

        End Sub
        ''' <summary>
        ''' Resets the add-row form. The counter goes blank, so the next save inserts; the location
        ''' list is reloaded for the current warehouse with the lkreturri setting selected; amounts
        ''' go to "0.00"; and the embalace code list is reloaded before hitungUangR recomputes its
        ''' amount. The posting panel follows chkPosting.
        ''' </summary>
        Private Sub clearAddNewRow()
            txtCounter.Text = String.Empty

            ddlLokasi.Enabled = True
            ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkreturri", HisConfiguration.AppId))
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
            ' hitungUangR has to follow the list reload, because it reads the selected item.
            CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, "EMBALACE", False)
            hitungUangR()
            AddNewRow_txtDiskon.Text = "0.00"
            AddNewRow_txtEmbalaceR.Text = "0.00"
            AddNewRow_txtEmbalaceO.Text = "0.00"

            If chkPosting.Checked Then
                CommonFunction.ShowPanel(pnlPosting, True)
            Else
                CommonFunction.ShowPanel(pnlPosting, False)
            End If


        End Sub

        ''' <summary>
        ''' Order matters: _OpenResep may set txtNoReg, which _OpenRegistrasiRI then reads, and the
        ''' registration lookup sets txtKodeDokter before _OpenDokter runs.
        ''' </summary>
        Private Sub GetKeterangan()
            _OpenResep()
            _OpenRegistrasiRI()
            _OpenDokter()
            _OpenGudang()
        End Sub

        Private Sub hitungTotal()
        End Sub
        Private Sub hitungUangR()
            Dim nil As Double = 0
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                nil = 0
            Else
                ' _OpenRegistrasiRI upper-cases lblKodePerusahaan and this comparison is
                ' case-sensitive, so only an upper-case instkry setting can match.
                If Trim(lblKodePerusahaan.Text) = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                    nil = 0
                Else
                    Dim tmptrim As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                    Select Case tmptrim
                        Case "01"
                            nil = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                        Case "02"
                            nil = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                        Case "03"
                            nil = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                    End Select
                End If
            End If
            AddNewRow_lblUangR.Text = CStr(nil)
        End Sub
        ''' <summary>
        ''' Reads the posting flag of the header with the number in txtNoBukti; an unsaved or
        ''' unknown number counts as not posted.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim objReturHD As New returResepRiHD
            Dim result As Boolean
            With objReturHD
                .Nobukti = txtNoBukti.Text.Trim
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    result = .Posting.Value
                Else
                    result = False
                End If
            End With
            objReturHD.Dispose()
            objReturHD = Nothing
            Return result
        End Function
        ''' <summary>
        ''' Same lock-down as the posted branch of _Open: adding is off, the edit and delete columns
        ''' are hidden, the posting panel is shown, only Void is left (if edit rights allow), and
        ''' the copy button is off.
        ''' </summary>
        Private Sub _setToolbarVisibleButtonAfterPosting()
            btnAddNewRow.Enabled = False
            gridReturResep.Columns(0).Visible = False
            gridReturResep.Columns(1).Visible = False
            CommonFunction.ShowPanel(pnlPosting, True)
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = MyBase.AllowEdit(MODULE_ID.Trim)
            End With
            btnSalinRetur.Enabled = False
        End Sub

        ''' <summary>
        ''' Loads a header: with Max blank it uses txtNoBukti, otherwise Max (the number _save has
        ''' just drawn). recStatus picks the current, next or previous record relative to that
        ''' number.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            Dim objReturHD As New returResepRiHD
            With objReturHD
                If Len(Trim(Max)) = 0 Then
                    .Nobukti = txtNoBukti.Text
                Else
                    .Nobukti = Trim(Max)
                End If

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    initField()

                    txtNoBuktiRI.Text = .NoBuktiRI.Value.Trim
                    txtNoJO.Text = .NoJO.Value.Trim
                    txtNoBukti.Text = Trim(.Nobukti.Value)
                    txtNoResep.Text = Trim(.BuktiRsp.Value)
                    txtTanggal.Text = Format(.Tgtrans.Value.Date, "dd-MM-yyyy")
                    txtNoReg.Text = .NoReg.Value.Trim

                    ' GetKeterangan runs before the warehouse, location and PPn are set below,
                    ' because _OpenResep overwrites them with values from the prescription; the
                    ' header's stored values then win.
                    GetKeterangan() 'enlighten informasi

                    'ddlLokPemb
                    CommonFunction.SelectListItem(ddlLokPemb, Trim(Math.Abs(CInt(.byrfm.Value))))
                    'Gudang
                    txtKodeGudang.Text = .Kdgudang.Value.Trim
                    CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    'Lokasi
                    CommonFunction.SelectListItem(ddlLokasi, Trim(.Kdlokasi.Value))

                    ' The checkboxes mirror the stored flags, and lblKetPPn shows the PPn factor
                    ' stored with the header rather than the current configuration.
                    chkPosting.Checked = .Posting.Value
                    chkPPn.Checked = .PPn.Value
                    lblKetPPn.Text = Format(.FPPn.Value, "#,##0.00")

                    ' A posted header locks the screen; otherwise the normal toolbar from
                    ' setToolbarVisibleButton comes back.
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
                    ' Next or Previous past the last record leaves the screen as it is; only a
                    ' CurrentRecord miss resets the form to a blank return while keeping the typed
                    ' number.
                    If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If
                    txtNoResep.Text = String.Empty
                    txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                    txtNoReg.Text = String.Empty
                    txtKodeDokter.Text = String.Empty
                    lblNamaDokter.Text = String.Empty
                    ' The unsaved form takes the gdreturri warehouse, whereas prepareScreen uses
                    ' gdri.
                    txtKodeGudang.Text = Methods.GetSettingParameter("gdreturri", HisConfiguration.AppId)
                    CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    _OpenGudang()

                    CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkreturri", HisConfiguration.AppId))
                    ddlLokasi.Items.Clear()
                    _OpenRegistrasiRI()

                    chkPosting.Checked = False
                    chkPPn.Checked = False

                    lblTotal.Text = "0.00"
                    lblTotalSelisih.Text = "0.00"
                    lblPPn.Text = "0.00"
                    lblKetPPn.Text = CStr(HisConfiguration.SetVar_PPn)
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

            End With
            objReturHD.Dispose()
            objReturHD = Nothing
            ' The grid is reloaded after Page.DataBind, so the grid and totals reflect the number
            ' now in txtNoBukti; the banner follows the loaded registration and job order.
            Page.DataBind()
            UpdateViewGridReturRsp()

            PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            PatientBanner.AppID = "RI_"
            PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            PatientBanner.GetPatientBannerInformation()
        End Sub

        ''' <summary>
        ''' A blank number does nothing. The lines go first, by number, and then the header. Only
        ''' when the header delete succeeds is the WorkList transaction number cleared (with
        ''' IsOrderBecomeWorkList on and a job order present) and the screen reset.
        ''' </summary>
        Private Sub _deleteNoBukti()
            If Len(txtNoBukti.Text.Trim) = 0 Then
                Exit Sub
            End If

            _deleteAllRetur()
            Dim objReturHD As New returResepRiHD
            With objReturHD
                .Nobukti = Trim(txtNoBukti.Text)
                If .Delete() Then

                    ' Update work list
                    Dim myvar As New SetVar
                    ' And evaluates both sides, and CBool throws if the setting text is not a
                    ' Boolean.
                    If CBool(myvar.GetValue("IsOrderBecomeWorkList", "RS_")) And (Len(txtNoJO.Text.Trim) > 0) Then
                        Dim wl As New WorkList
                        With wl
                            .NoJO = txtNoJO.Text.Trim
                            .NoTransaksi = String.Empty
                            .UsrUpdate = LoggedOnUserID.Trim
                            .UpdateHDNoTransaksiFromDeleteReturResep()
                        End With
                        wl.Dispose()
                        wl = Nothing
                    End If

                    prepareScreen()
                End If
            End With
            objReturHD.Dispose()
            objReturHD = Nothing
        End Sub
        ''' <summary>
        ''' Inserts or updates the header from the form. With stlokasi set to "1", cekStatusLokasi
        ''' first checks the chosen warehouse and location with status code 1027. A blank txtNoBukti
        ''' gets a new number, which is passed to _Open at the end so the form reloads with it; for
        ''' an existing number notrs stays empty and _Open uses txtNoBukti. AddNewRetur and
        ''' SalinRetur rely on txtNoBukti holding the saved number afterwards.
        ''' </summary>
        Private Sub _save(Optional ByVal fposting As Boolean = False)
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
                Dim KdStatus As String = "1027"
                CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(KdStatus))
            End If

            Dim notrs As String = ""
            Dim mi As Integer = 1
            Dim objReturHD As New returResepRiHD
            Dim _returResepRiHD As returResepRiHD
            Dim Isfound As Boolean = False
            With objReturHD
                .Nobukti = Trim(txtNoBukti.Text)
                ' The choice between Update and Insert is made from the number as typed, before
                ' any new number is drawn.
                Isfound = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                If Len(Trim(txtNoBukti.Text)) = 0 Then
                    _returResepRiHD = New returResepRiHD
                    ' The new number comes from the header object's default member, given the
                    ' current time.
                    notrs = objReturHD(Now).Value
                    .Nobukti = Trim(notrs)
                Else
                    .Nobukti = Trim(txtNoBukti.Text)
                End If
                .Tgtrans = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                .Kdgudang = Trim(txtKodeGudang.Text)
                .Kdlokasi = Trim(ddlLokasi.SelectedItem.Value)
                .BuktiRsp = Trim(txtNoResep.Text)
                .NoReg = Trim(txtNoReg.Text)
                .PPn = chkPPn.Checked
                ' The PPn factor is taken from the current configuration at every save, while the
                ' PPn flag comes from the checkbox.
                .FPPn = HisConfiguration.SetVar_PPn
                ' The header is stored unposted even on approval; posting is done afterwards by
                ' History.DoPosting on the number of the header just written.
                .Posting = False
                .Updater = LoggedOnUserID
                .Lupdate1 = Date.Now
                ' The list value "0" gives False and "1" gives True.
                .byrfm = CBool(CInt(ddlLokPemb.SelectedItem.Value))
                .KdAlsRetur = Trim(ddlAlsRetur.SelectedItem.Value)
                .KdJenisRetur = Trim(ddlJenisRetur.SelectedItem.Value)
                .NoBuktiRI = txtNoBuktiRI.Text.Trim
                .NoJO = txtNoJO.Text.Trim

                If Isfound Then
                    .Update()
                Else
                    .Insert()
                End If

                ' Posting uses the room, class and charge codes and the doctor that
                ' _OpenRegistrasiRI placed in the form, and MasukPembayaran follows the payment
                ' place list.
                If fposting Then
                    Dim objHistory As New History
                    With objHistory
                        .nomorRegistrasi = Trim(txtNoReg.Text)
                        .JamTransaksi = Format(Now(), "HH:mm")
                        .kdruang = Trim(lblKdRuang.Text)
                        .kdkelas = Trim(lblKdKelas.Text)
                        .KdDokter = Trim(txtKodeDokter.Text)
                        .kdcharge = Trim(lblKdCharge.Text)
                        .updater = LoggedOnUserID
                        .tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                        .MasukPembayaran = CBool(Trim(ddlLokPemb.SelectedItem.Value))
                        If .DoPosting(transType.returresepri, Trim(objReturHD.Nobukti.Value)) Then

                            ' Update work list
                            Dim myvar As New SetVar
                            ' On successful posting, with the work list setting on and a job order
                            ' present, the WorkList entry for this job order and the lynrtrri
                            ' service code gets this transaction number, status 99, closed, and
                            ' today's date at midnight (DateSerial drops the time). The job order
                            ' is marked validated only if that update succeeds.
                            If CBool(myvar.GetValue("IsOrderBecomeWorkList", "RS_")) And (Len(txtNoJO.Text.Trim) > 0) Then
                                Dim wl As New WorkList
                                With wl
                                    .NoJO = txtNoJO.Text.Trim
                                    .KdLayan = myvar.GetValue("lynrtrri", "FM_").Trim
                                    .NoTransaksi = txtNoBukti.Text.Trim
                                    .KdStatus = "99"
                                    .Tutup = True
                                    .TglRealisasi = DateSerial(Year(Now), Month(Now), DateAndTime.Day(Now))
                                    .UsrUpdate = LoggedOnUserID.Trim
                                    If .UpdateDTStatusTglRealisasi(False) Then
                                        _updateValidasiWorkList(True)
                                    End If
                                End With
                                wl.Dispose()
                                wl = Nothing
                            End If


                        End If
                    End With
                End If

            End With
            objReturHD.Dispose()
            objReturHD = Nothing
            _Open(DRAVANIXRecStatus.CurrentRecord, notrs)

        End Sub

        ''' <summary>
        ''' Sets the WorkList validation flag for the job order in txtNoJO; a blank job order does
        ''' nothing.
        ''' </summary>
        Private Sub _updateValidasiWorkList(ByVal Validasi As Boolean)
            If Len(txtNoJO.Text.Trim) = 0 Then
                Exit Sub
            End If

            Dim wl As New WorkList
            With wl
                .NoJO = txtNoJO.Text.Trim
                .Validasi = Validasi
                .UsrUpdate = LoggedOnUserID.Trim
                .UpdateValidasiByNoJO()
            End With
            wl.Dispose()
            wl = Nothing
        End Sub

        ''' <summary>
        ''' Unposts through History.DoUnposting; a blank number does nothing. On success, with the
        ''' work list setting on, the WorkList entry is reopened (status 01, not closed, no
        ''' transaction number) and marked unvalidated, reversing what _save did on posting; the
        ''' header is then reloaded.
        ''' </summary>
        Private Sub _Void()
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            If Len(txtNoBukti.Text.Trim) = 0 Then
                Exit Sub
            End If

            Dim objHistory As New History
            objHistory.KdDokter = Trim(txtKodeDokter.Text)
            If objHistory.DoUnposting(transType.unpostingReturRI, Trim(txtNoBukti.Text)) Then

                ' Update work list
                Dim myvar As New SetVar
                If CBool(myvar.GetValue("IsOrderBecomeWorkList", "RS_")) And (Len(txtNoJO.Text.Trim) > 0) Then
                    Dim wl As New WorkList
                    With wl
                        .NoJO = txtNoJO.Text.Trim
                        .KdLayan = myvar.GetValue("lynrtrri", "FM_").Trim
                        .NoTransaksi = String.Empty
                        .KdStatus = "01"
                        .Tutup = False
                        .UsrUpdate = LoggedOnUserID.Trim
                        If .UpdateDTStatusTglRealisasi(True) Then
                            _updateValidasiWorkList(False)
                        End If
                    End With
                    wl.Dispose()
                    wl = Nothing
                End If

                _Open(DRAVANIXRecStatus.CurrentRecord)
            End If
        End Sub
        ''' <summary>
        ''' Saves one line. _save runs first so that a header exists and txtNoBukti holds its
        ''' number; when the header is found, _Open leaves txtCounter and the AddNewRow_ inputs
        ''' alone, so they are still read below. A blank txtCounter means a new line (Insert);
        ''' otherwise the line with that counter is updated.
        ''' </summary>
        Private Sub AddNewRetur(Optional ByVal bposting As Boolean = False)
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            _save()
            Dim Returresep As New returResepRiDT
            Dim isSukses As Boolean = False
            Dim isFound As Boolean = False
            Dim qty, hj, selisih, diskonpc, diskonrp, selisihrp, embR, embO As Double
            With Returresep
                .Nobukti = Trim(txtNoBukti.Text)
                If Len(Trim(txtCounter.Text)) = 0 Then
                    isFound = False
                Else : .Nobukti = Trim(txtNoBukti.Text)
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                    isFound = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                End If

                .Nobukti = Trim(txtNoBukti.Text)
                If Len(txtCounter.Text.ToString.Trim) > 0 Then
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                End If
                .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)
                qty = CDbl(AddNewRow_txtJumlahObat.Text)
                hj = CDbl(AddNewRow_txtHarga.Text)
                selisih = CDbl(AddNewRow_txtSelisih.Text)
                diskonpc = CDbl(AddNewRow_txtDiskon.Text)
                embR = CDbl(AddNewRow_txtEmbalaceR.Text)
                embO = CDbl(AddNewRow_txtEmbalaceO.Text)
                ' DiskonRp stores the discount on the price plus the discount on selisih, each as
                ' pbulat of the full amount minus pbulat of the discounted amount. Example before
                ' pbulat: qty 2, hj 10000, selisih 500 and diskonpc 10 give 20000 − 18000 = 2000
                ' and 1000 − 900 = 100, so 2100.
                diskonrp = CommonFunction.pbulat(qty * hj, 50) - CommonFunction.pbulat(((qty * hj) * (1 - diskonpc / 100)), 50)
                selisihrp = CommonFunction.pbulat((qty * selisih), 50) - CommonFunction.pbulat(((qty * selisih) * (1 - diskonpc / 100)), 50)
                Dim subtotal As Double = diskonrp + selisihrp
                .QtySatuan = qty
                .Satuan = Trim(AddNewRow_Satuan.Text)
                .Expired = CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy")
                .Posting = bposting
                .HargaJual = hj
                .Selisih = selisih
                .BuktiRsp = Trim(txtNoResep.Text)
                .EmbalaceR = embR
                .EmbalaceO = embO
                .DiskonPc = diskonpc
                .DiskonRp = subtotal
                Dim uangr1 As Double
                ' KdUangR is left empty and the amount is 0 when no code is selected or the
                ' patient's company matches the instkry setting; otherwise it uses the same
                ' setting per code as hitungUangR.
                If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                    uangr1 = 0
                    .KdUangR = String.Empty
                Else
                    If Trim(lblKodePerusahaan.Text) = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                        uangr1 = 0
                        .KdUangR = String.Empty
                    Else
                        .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                        Dim tmptrim As String = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                        Select Case tmptrim
                            Case "01"
                                uangr1 = Convert.ToDouble(Methods.GetSettingParameter("uangrmurah", HisConfiguration.AppId))
                            Case "02"
                                uangr1 = Convert.ToDouble(Methods.GetSettingParameter("uangrsdg", HisConfiguration.AppId))
                            Case "03"
                                uangr1 = Convert.ToDouble(Methods.GetSettingParameter("uangrmahal", HisConfiguration.AppId))
                        End Select
                    End If
                End If
                .UangR = uangr1
                ' The line amount is the discounted price plus the discounted selisih, each
                ' through pbulat, plus both embalace values and uangr once per line, not per unit.
                ' With the example above and no extras, that is 18000 + 900 = 18900 before pbulat;
                ' UpdateViewGridReturRsp computes the same sum as the row subtotal.
                Dim hitung2 As Double = CommonFunction.pbulat((qty * hj * (1 - diskonpc / 100)), 50) + CommonFunction.pbulat(qty * selisih * (1 - diskonpc / 100), 50) + embR + embO + uangr1

                .Jumlah = hitung2

                If isFound Then
                    .Counter = New SqlGuid(txtCounter.Text)
                    isSukses = .Update()
                    ' The panel is hidden here only after an update; after an insert,
                    ' btnAddNewRow_Click hides it.
                    CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
                Else
                    isSukses = .Insert()
                End If

                ' A failed write leaves the form filled, so the entry is not lost.
                If isSukses Then
                    UpdateViewGridReturRsp()
                    clearAddNewRow()
                End If
            End With
            Returresep.Dispose()
            Returresep = Nothing
        End Sub
        ''' <summary>
        ''' Deletes the line keyed by the transaction number and txtCounter, which the caller sets
        ''' first; New SqlGuid throws if txtCounter is not a Guid string. Afterwards the form is
        ''' cleared and the grid reloaded.
        ''' </summary>
        Private Sub _deleteRetur(ByVal ItemID As String)
            If Len(Trim(txtNoBukti.Text)) = 0 Then
                Exit Sub
            End If

            Dim returresep As New returResepRiDT
            With returresep
                .Nobukti = Trim(txtNoBukti.Text)
                .Counter = New SqlGuid(Trim(txtCounter.Text))
                .Delete()
            End With
            returresep.Dispose()
            returresep = Nothing
            clearAddNewRow()
            UpdateViewGridReturRsp()
        End Sub
        ''' <summary>
        ''' Removes every line of the current transaction; _deleteNoBukti calls it before deleting
        ''' the header.
        ''' </summary>
        Private Sub _deleteAllRetur()
            If Len(Trim(txtNoBukti.Text)) = 0 Then
                Exit Sub
            End If

            Dim retrspdt As New returResepRiDT
            With retrspdt
                .Nobukti = Trim(txtNoBukti.Text)
                .DeleteByNoBukti()
            End With
            retrspdt.Dispose()
            retrspdt = Nothing
        End Sub
        ''' <summary>
        ''' Reloads the lines for txtNoBukti, adds a computed subtotal column and sets both total
        ''' labels. Per line, total1 is the discounted price through pbulat plus embalace R and O
        ''' and uangr, selisih1 is the discounted selisih through pbulat, and the subtotal is their
        ''' sum. lblTotal adds up total1 and lblTotalSelisih adds up selisih1. The view is kept in
        ''' Session("DictatedDV"), so sorting keeps the computed subtotals without another query.
        ''' </summary>
        Private Sub UpdateViewGridReturRsp()
            Dim Returresep As New returResepRiDT
            Dim dtexp, retrsp, totalselisih, total As Double
            retrsp = 0
            dtexp = 0
            total = 0
            totalselisih = 0
            Dim hargajual As Double = 0
            Dim selisih As Double = 0
            Dim dr() As DataRow
            Dim qty As Double = 0
            Dim diskonpc As Double = 0
            Dim embalacer As Double = 0
            Dim embalaceo As Double = 0
            Dim uangr As Double = 0
            Dim dt As DataTable
            With Returresep
                .Nobukti = Trim(txtNoBukti.Text)
                dt = .SelectByNoBukti
            End With
            Returresep.Dispose()
            Returresep = Nothing

            dt.Columns.Add("subtotal", GetType(Decimal))
            dr = dt.Select
            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"
            If dr.Length > 0 Then
                ' One-based loop over the row array, hence the i - 1 index.
                For i As Integer = 1 To dr.Length
                    qty = CDbl(dr(i - 1).Item("qtysatuan"))
                    hargajual = CDbl(dr(i - 1).Item("hargajual"))
                    selisih = CDbl(dr(i - 1).Item("selisih"))
                    diskonpc = CDbl(dr(i - 1).Item("diskonpc"))
                    embalacer = CDbl(dr(i - 1).Item("embalacer"))
                    embalaceo = CDbl(dr(i - 1).Item("embalaceO"))
                    uangr = CDbl(dr(i - 1).Item("uangr"))
                    ' Example before pbulat: qty 2, hargajual 10000 and diskonpc 10 with embalace
                    ' and uangr at 0 give 18000; selisih 500 gives 900; the subtotal is 18900.
                    Dim total1 As Double = CommonFunction.pbulat((qty * hargajual * (1 - diskonpc / 100)), 50) + embalacer + embalaceo + uangr
                    Dim selisih1 As Double = CommonFunction.pbulat(qty * selisih * (1 - diskonpc / 100), 50)
                    total += total1
                    totalselisih += selisih1
                    Dim sub1 As Double = total1 + selisih1
                    dr(i - 1).Item("subtotal") = sub1
                Next
            End If
            lblTotal.Text = Format(total, "#,##0.00")
            lblTotalSelisih.Text = Format(totalselisih, "#,##0.00")
            gridReturResep.DataSource = dt.DefaultView
            gridReturResep.DataBind()
            Session("DictatedDV") = dt.DefaultView
        End Sub

        ''' <summary>
        ''' Shows the warehouse name for txtKodeGudang, or blank when it is not found.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim objGudang As New gudang
            With objGudang
                .KdGudang = Trim(txtKodeGudang.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            objGudang.Dispose()
            objGudang = Nothing
        End Sub
        ''' <summary>
        ''' Shows the doctor name for txtKodeDokter, or blank when it is not found.
        ''' </summary>
        Private Sub _OpenDokter()
            Dim objDokter As New Dokter
            With objDokter
                .Kode = Trim(txtKodeDokter.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaDokter.Text = Trim(.Nama.Value)
                Else
                    lblNamaDokter.Text = String.Empty
                End If
            End With
            objDokter.Dispose()
            objDokter = Nothing
        End Sub
        ''' <summary>
        ''' Fills the patient labels for txtNoReg. Several labels feed other methods:
        ''' lblKodePerusahaan feeds the uang R rules, lblKdRuang, lblKdKelas and lblKdCharge feed
        ''' posting, and txtKodeDokter feeds posting and unposting. When the registration is not
        ''' found, all of them are blanked, which also clears the doctor code.
        ''' </summary>
        Private Sub _OpenRegistrasiRI()
            Dim objRegistrasiRI As New resepri
            With objRegistrasiRI
                .NoReg = Trim(txtNoReg.Text)

                If .GetPatientRIDataByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                    lblNoRm.Text = Trim(.NoRM.Value)
                    lbtnNamaPasienInfo.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value) & "<br />" & Trim(.NmDokter.Value) & "<br />" & Trim(.NmPerusahaan.Value)
                    lbtnNamaPasien.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value)
                    ' The sex code is compared upper-cased as L or P; any other value shows
                    ' nothing.
                    Select Case Trim(.KdSeks.Value.ToUpper)
                        Case "L"
                            lblJenisKelamin.Text = "Laki - laki"
                        Case "P"
                            lblJenisKelamin.Text = "Perempuan"
                        Case Else
                            lblJenisKelamin.Text = String.Empty
                    End Select
                    lbtnAlamat.Text = Trim(.Alamat.Value)
                    lblTelp.Text = Trim(.Telp.Value)
                    lbtnTglLahir.Text = Format(.TgLahir.Value.Date, "dd-MM-yyyy")
                    lblKodePerusahaan.Text = Trim(.KdPerusahaan.Value.ToUpper)
                    lblPerusahaan.Text = Trim(.NmPerusahaan.Value)
                    lblKdRuang.Text = Trim(.KdRuang.Value)
                    lblNmRuang.Text = Trim(.NmRuang.Value)
                    lblKdTipeP.Text = Trim(.KdJmBayar.Value)
                    lblNmTipeP.Text = Trim(.NmJmBayar.Value)
                    lblKdKelas.Text = Trim(.KdKelas.Value)
                    lblNmKelas.Text = Trim(.NmKelas.Value)
                    lblKdJTKelas.Text = Trim(.kdjtkelas.Value)
                    lblNoTT.Text = Trim(.NoTT.Value)
                    lblKdCharge.Text = Trim(.KdCharge.Value)
                    lblNmCharge.Text = Trim(.NmCharge.Value)
                    txtKodeDokter.Text = Trim(.KdDokter.Value)
                    _OpenDokter()
                Else
                    lbtnNamaPasienInfo.Text = String.Empty
                    lblNoRm.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lblJenisKelamin.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty
                    lblKodePerusahaan.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    lblKdRuang.Text = String.Empty
                    lblNmRuang.Text = String.Empty
                    lblKdTipeP.Text = String.Empty
                    lblNmTipeP.Text = String.Empty
                    lblKdKelas.Text = String.Empty
                    lblNmKelas.Text = String.Empty
                    lblKdJTKelas.Text = String.Empty
                    lblNoTT.Text = String.Empty
                    lblKdCharge.Text = String.Empty
                    lblNmCharge.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    txtKodeDokter.Text = String.Empty
                End If

            End With
            objRegistrasiRI.Dispose()
            objRegistrasiRI = Nothing
        End Sub
        ''' <summary>
        ''' A blank prescription number leaves everything unchanged. A found prescription supplies
        ''' the registration, doctor and PPn, and the return warehouse comes from the gdreturri
        ''' setting with its location list refilled; an unknown number clears those fields and both
        ''' lists.
        ''' </summary>
        Private Sub _OpenResep()
            Dim objHisResepRI As ResepRiHd
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Exit Sub
            Else
                objHisResepRI = New ResepRiHd
                With objHisResepRI
                    .Noresep = Trim(txtNoResep.Text)
                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        txtNoReg.Text = Trim(.Noreg.Value)
                        txtKodeDokter.Text = Trim(.Dokter.Value)
                        chkPPn.Checked = .PPn.Value
                        lblKetPPn.Text = .FPPn.Value.ToString
                        ' The return goes into the warehouse of the gdreturri setting, as in _Open.
                        txtKodeGudang.Text = Methods.GetSettingParameter("gdreturri", HisConfiguration.AppId)
                        _OpenGudang()

                        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    Else
                        txtNoReg.Text = String.Empty
                        txtKodeDokter.Text = String.Empty
                        ddlPoliklinik.Items.Clear()
                        txtKodeGudang.Text = String.Empty
                        ddlLokasi.Items.Clear()
                        chkPPn.Checked = False
                        lblKetPPn.Text = "0.00"
                    End If
                End With
                objHisResepRI.Dispose()
                objHisResepRI = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Puts QtyDitagih of the prescription line with this counter into AddNewRow_QtyResep, the
        ''' limit that btnAddNewRow_Click checks against; it is "0.00" when no line is found.
        ''' </summary>
        Private Sub _CekQtyResep(ByVal counter As String)
            Dim ResepRI As New ResepRiDt
            With ResepRI
                .Counter = New SqlGuid(Trim(counter))
                If .SelectOneByCounter.Rows.Count > 0 Then
                    AddNewRow_QtyResep.Text = .QtyDitagih.Value.ToString
                Else
                    AddNewRow_QtyResep.Text = "0.00"
                End If
            End With
        End Sub
        ''' <summary>
        ''' Lists the prescription lines of this registration for the jnjualri sale type and the
        ''' chosen payment place ("1" gives True), binds them to the copy grid and keeps the view in
        ''' Session("DictatedDVSR") for sorting.
        ''' </summary>
        Private Sub UpdateViewGridSalinRetur()
            Dim sr As New ResepRiDt

            Dim dt As DataTable
            With sr
                .NoReg = Trim(txtNoReg.Text)
                .JnJual = Methods.GetSettingParameter("jnjualri", HisConfiguration.AppId)
                .byrfm = CBool(ddlLokPemb.SelectedItem.Value.Trim)
                dt = .SelectForReturRspByNoRegByrfm
            End With
            sr.Dispose()
            sr = Nothing

            gridSalinRetur.DataSource = dt.DefaultView
            gridSalinRetur.DataBind()

            Session("DictatedDVSR") = dt.DefaultView
        End Sub
        ''' <summary>
        ''' Builds a fresh table through the ByRef argument; SalinRetur fills every column by these
        ''' names before passing the table to InsertSalinRetur.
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
        ''' Copies the checked lines of the copy grid into the return. Each checked line is priced
        ''' as in AddNewRetur, using the quantity typed in txtQtyRetur and the row's price, selisih,
        ''' discount, embalace and uang R values. A zero quantity, or no checked line, throws before
        ''' anything is written; only after that is the header saved, the lines inserted in one
        ''' InsertSalinRetur call and the grid reloaded.
        ''' </summary>
        Private Sub SalinRetur()
            Dim tbl As DataTable = Nothing
            Dim isChecked As Integer = 0
            Dim sb As New StringBuilder

            'Create temporary table
            CreateTmpTable(tbl)
            ' Controls are found by id in each row, and each data row is expected to carry all of
            ' them.
            For Each item As DataGridItem In gridSalinRetur.Items
                Dim chk As CheckBox = CType(item.FindControl("_chkPesan"), CheckBox)
                Dim Lblstcounter As Label = CType(item.FindControl("_lblCounter"), Label)
                Dim Lblnoresep As Label = CType(item.FindControl("_lblNoResep"), Label)

                Dim LblkdBarang As Label = CType(item.FindControl("_lblKdBarang"), Label)
                Dim qty As TextBox = CType(item.FindControl("txtQtyRetur"), TextBox)
                Dim satuan As Label = CType(item.FindControl("_lblSatuan"), Label)
                Dim LblStHarga As Label = CType(item.FindControl("_lblHarga"), Label)
                Dim LblStSelisih As Label = CType(item.FindControl("_lblSelisih"), Label)
                Dim LblDiskonPc As Label = CType(item.FindControl("_lblDiskonPc"), Label)
                Dim LblStSttotal As Label = CType(item.FindControl("_lblExpired"), Label)

                Dim LblQtykemasr As Label = CType(item.FindControl("_lblQtyKemasR"), Label)
                Dim LblkemasR As Label = CType(item.FindControl("_lblKemasR"), Label)
                Dim Lblmbr As Label = CType(item.FindControl("_lblEmbalaceR"), Label)
                Dim LblQtykemaso As Label = CType(item.FindControl("_lblQtyKemasO"), Label)
                Dim LblkemasO As Label = CType(item.FindControl("_lblKemasO"), Label)
                Dim Lblmbo As Label = CType(item.FindControl("_lblEmbalaceO"), Label)
                Dim Lblkduangr As Label = CType(item.FindControl("_lblKdUangR"), Label)
                Dim LbluangR As Label = CType(item.FindControl("_lblUangR"), Label)

                If chk.Checked Then
                    Dim nr As DataRow
                    Dim selisih, diskonpc, diskonrp, selisihrp, embR, embO, uangr As Double
                    Dim hargajl As Double
                    Dim jml As Double
                    isChecked += 1

                    nr = tbl.NewRow
                    ' This is filled before _save, so on a new return it holds the blank number;
                    ' the saved number reaches InsertSalinRetur as its last argument.
                    nr("nobukti") = Trim(txtNoBukti.Text)
                    nr("kdbarang") = Trim(LblkdBarang.Text)
                    nr("counter") = Trim(Lblstcounter.Text)
                    jml = CDbl(Trim(qty.Text))
                    hargajl = CDbl(Trim(LblStHarga.Text))
                    selisih = CDbl(Trim(LblStSelisih.Text))
                    diskonpc = CDbl(Trim(LblDiskonPc.Text))
                    embR = CDbl(Trim(Lblmbr.Text))
                    embO = CDbl(Trim(Lblmbo.Text))
                    uangr = CDbl(Trim(LbluangR.Text))
                    diskonrp = CommonFunction.pbulat(jml * hargajl, 50) - CommonFunction.pbulat(((jml * hargajl) * (1 - diskonpc / 100)), 50)
                    selisihrp = CommonFunction.pbulat((jml * selisih), 50) - CommonFunction.pbulat(((jml * selisih) * (1 - diskonpc / 100)), 50)
                    ' Same amount as Jumlah in AddNewRetur, but uang R here is the row's shown
                    ' value rather than a settings lookup.
                    Dim hitung2 As Double = CommonFunction.pbulat((jml * hargajl * (1 - diskonpc / 100)), 50) + CommonFunction.pbulat(jml * selisih * (1 - diskonpc / 100), 50) + embR + embO + uangr
                    ' This check comes after the amounts are computed but before the row is added,
                    ' so a zero quantity on any checked line stops the whole copy.
                    If jml = 0 Then
                        Throw New Exception("Qty Retur harus lebih dari 0 !")
                    End If
                    nr("qty") = jml
                    nr("satuan") = Trim(satuan.Text)
                    nr("harga") = hargajl
                    nr("selisih") = selisih

                    nr("diskonpc") = diskonpc
                    nr("diskonrp") = diskonrp + selisihrp
                    ' The expiry date is read from the _lblExpired label.
                    nr("expired") = CommonFunction.CDate(LblStSttotal.Text, "dd-MM-yyyy")

                    nr("posting") = False
                    nr("noresep") = Trim(Lblnoresep.Text)
                    nr("qtykemasr") = CDbl(Trim(LblQtykemasr.Text))
                    nr("embalacer") = embR
                    nr("kemasr") = Trim(LblkemasR.Text)
                    nr("qtykemaso") = CDbl(Trim(LblQtykemaso.Text))
                    nr("embalaceo") = embO
                    nr("kemaso") = Trim(LblkemasO.Text)
                    nr("uangr") = uangr
                    nr("kduangr") = Trim(Lblkduangr.Text)
                    nr("jumlah") = hitung2
                    tbl.Rows.Add(nr)

                End If
            Next
            If isChecked = 0 Then
                Throw New Exception("Anda belum memilih Resep yang akan diretur !")
            End If

            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelReturRspAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, False)
            ' _save reloads the header through _Open, which puts the new number into txtNoBukti
            ' for the insert below.
            _save()

            Dim ret As New returResepRiDT
            With ret
                .InsertSalinRetur(tbl, Now, LoggedOnUserID, Trim(txtNoBukti.Text))
            End With
            ret.Dispose()
            ret = Nothing
            UpdateViewGridReturRsp()

        End Sub


#End Region

    End Class
End Namespace
