' Maintains one gudang record and its Lokasi rows on a single page, working through the DRAVANIX
' business objects gudang, Lokasi and statusLokasiHD. The header text boxes hold the gudang
' fields, and txtKodeGudang is the key that every load, save and delete reads. gridLokasi lists
' the Lokasi rows for that key, and panelLokasiAddNewRow is the form used to add or edit one row.
' Saving a Lokasi row first saves the header, so the parent record exists before the child is
' written. The grid's DataView is kept in Session so that sorting can rebind the grid without
' querying again.
#Region " Imports "

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.SystemFrameWork
Imports System.Data.SqlTypes
Imports Telerik.Web.UI
#End Region

Namespace Web.secure.master.GudangLokasi
Public Class gudang
    Inherits PageBase

#Region " Member Variables "
    Private _searchKey As Boolean
    Private _currentBrowseType As String
    ''' <summary>
    ''' Serves as the toolbar's menu ID and as the key for the page access check in Page_Load.
    ''' </summary>
    Private MODULE_ID As String = "81021"
#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Page Events "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request, so toolbar settings, panel state and client
        ' attributes must survive postbacks through the page's state.
        If IsPostBack Then Exit Sub

        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim()
        setToolbarVisibleButton()

        '-- hidden button yang tidak di-maintain 
        If Not Me(MODULE_ID) Then
            Throw New Exception(GetGlobalResourceObject("ErrorMessage", "AccessdeniedOnPage").ToString())
        End If

        CommonFunction.ShowPanel(panelHeader, True)
        ' The Lokasi entry panel stays hidden until the grid raises "__AddNewRow" or "Edit".
        CommonFunction.ShowPanel(panelLokasiAddNewRow, False)

        Dim hasQueryString As Boolean = ReadQueryString()
        If hasQueryString Then
        Else
            prepareScreen()
        End If


        ' Both client handlers are given the text box's ClientID, which is produced at render
        ' time, so the markup cannot hard-code it.
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudangAll('" & txtKodeGudang.ClientID & "');")
        txtKodeGudang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudangall,document.getElementById('" & txtKodeGudang.ClientID & "').value,'" & txtKodeGudang.ClientID & "','kdgudang');")

        CommonFunction.Focus(Me, txtKodeGudang.ClientID)

        Me.DataBind()
    End Sub

#End Region

#Region " Control Events "
    Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        ' Loads the header for the typed code and refreshes the grid through _Open, then clears
        ' the entry panel so no values from the previous gudang remain in it.
        _Open(DRAVANIXRecStatus.CurrentRecord)
        LokasiPrepareScreen()
        CommonFunction.Focus(Me, txtNamaGudang.ClientID)
    End Sub

    Private Sub gridLokasi_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridLokasi.ItemCommand
        System.Diagnostics.Debug.WriteLine(e.CommandName)

        Dim lblKodeLokasi As Label
        Dim lblKodeStatus As Label
        Dim lblNamaLokasi As Label
        Dim lblleadtime As Label
        Dim lblleadtimeMax As Label
        Dim lblTglMulai As Label
        Dim _discontinue As CheckBox
        Dim _konsinyasi As CheckBox
        Dim _temporary As CheckBox


        ' "__ROP()" is accepted but does nothing, and any command not listed here falls through
        ' with no effect.
        Select Case e.CommandName
            Case "__AddNewRow"
                CommonFunction.ShowPanel(panelLokasiAddNewRow, True)
                Lokasi_AddNewRow_txtKodeLokasi.Text = String.Empty
                ' Re-enables the key box, because an earlier "Edit" may have disabled it.
                Lokasi_AddNewRow_txtKodeLokasi.Enabled = True
                Lokasi_AddNewRow_txtNamaLokasi.Text = String.Empty
                Lokasi_AddNewRow_txtLeadtime.Text = "1"
                Lokasi_AddNewRow_txtLeadtimeMax.Text = "1"
                Lokasi_AddNewRow_txtTglMulai.Text = Format(DateTime.Now, "dd-MM-yyyy")
                Lokasi_AddNewRow_chkKonsinyasi.Checked = False
                Lokasi_AddNewRow_chkTemporari.Checked = False
                Lokasi_AddNewRow_chkDiscontinue.Checked = False
                loadStatusLokasi()

                CommonFunction.Focus(Me, Lokasi_AddNewRow_txtKodeLokasi.ClientID)

            Case "__ROP()"
                Exit Sub

            ' The row is removed immediately; the client confirm wired up in
            ' gridLokasi_ItemCreated is the only prompt.
            Case "__delete"
                lblKodeLokasi = CType(e.Item.FindControl("_lblKodeLokasi"), Label)
                If Not lblKodeLokasi Is Nothing Then
                    _deleteLokasi(lblKodeLokasi.Text)
                End If

            Case "Edit"
                CommonFunction.ShowPanel(panelLokasiAddNewRow, True)
                lblKodeLokasi = CType(e.Item.FindControl("_lblKodeLokasi"), Label)
                lblNamaLokasi = CType(e.Item.FindControl("_lblNamaLokasi"), Label)
                lblleadtime = CType(e.Item.FindControl("_lblleadtime"), Label)
                lblleadtimeMax = CType(e.Item.FindControl("_lblleadtimemax"), Label)
                lblTglMulai = CType(e.Item.FindControl("_lblTglMulai"), Label)
                lblKodeStatus = CType(e.Item.FindControl("_lblKodeStatus"), Label)
                _konsinyasi = CType(e.Item.FindControl("_chkKonsinyasi"), CheckBox)
                _temporary = CType(e.Item.FindControl("_chkTemporary"), CheckBox)
                _discontinue = CType(e.Item.FindControl("_chkDiscontinue"), CheckBox)
                ' The status list is filled before SelectListItem runs below, because an empty
                ' list would have no item to select.
                loadStatusLokasi()

                Lokasi_AddNewRow_txtKodeLokasi.Text = lblKodeLokasi.Text
                ' The key cannot be changed while editing, so AddNewLokasi finds the existing row
                ' and takes the Update branch.
                Lokasi_AddNewRow_txtKodeLokasi.Enabled = False
                Lokasi_AddNewRow_txtNamaLokasi.Text = Trim(lblNamaLokasi.Text)
                Lokasi_AddNewRow_txtLeadtime.Text = Trim(lblleadtime.Text)
                Lokasi_AddNewRow_txtLeadtimeMax.Text = Trim(lblleadtimeMax.Text)
                Lokasi_AddNewRow_txtTglMulai.Text = Trim(lblTglMulai.Text)
                Lokasi_AddNewRow_chkKonsinyasi.Checked = _konsinyasi.Checked
                Lokasi_AddNewRow_chkTemporari.Checked = _temporary.Checked
                Lokasi_AddNewRow_chkDiscontinue.Checked = _discontinue.Checked
                CommonFunction.SelectListItem(Lokasi_AddNewRow_ddlStatusLokasi, Trim(lblKodeStatus.Text))
        End Select

    End Sub

    Private Sub Lokasi_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lokasi_btnDone.Click
        CommonFunction.ShowPanel(panelLokasiAddNewRow, False)
    End Sub
    Private Sub Lokasi_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lokasi_btnAddNewRow.Click
        Page.Validate()
        ' Stops when any validator on the page fails, so AddNewLokasi never sees invalid input
        ' from this path.
        If Not Page.IsValid Then Exit Sub

        AddNewLokasi()

        CommonFunction.Focus(Me, Lokasi_AddNewRow_txtKodeLokasi.ClientID)
    End Sub
    Private Sub gridLokasi_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridLokasi.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim ibtnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not ibtnDelete Is Nothing Then
                    ' An onclick that returns the script's result lets a false return cancel the
                    ' postback, so the "__delete" command is not raised.
                    ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub
#End Region

#Region " Private Methods "
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidDelete
                ' Deletes the Lokasi rows first and the header only after that, as _deleteGudang
                ' does.
                _deleteGudang()

            Case CSSToolbarItem.tidNew
                prepareScreen()
                LokasiPrepareScreen()

            Case CSSToolbarItem.tidNext
                _Open(DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIXRecStatus.PreviousRecord)

            Case CSSToolbarItem.tidSave
                ' _save already reopens the record on success; the second open also refreshes the
                ' screen when validation stopped the save.
                _save()
                _Open(DRAVANIXRecStatus.CurrentRecord)


        End Select
    End Sub
    Private Sub loadStatusLokasi()
        Dim objStatusLokasiHD As New DRAVANIX.BussinessRules.statusLokasiHD
        Dim dtStatusLokasiHD As DataTable = objStatusLokasiHD.SelectAll()
        With Lokasi_AddNewRow_ddlStatusLokasi
            Dim i As Integer
            Dim drStatusLokasiHD() As DataRow
            drStatusLokasiHD = dtStatusLokasiHD.Select()
            ' With zero status rows, the old items stay in the list instead of the list being
            ' emptied. The loop counts from 1, so row i is at index i-1: three rows give indexes
            ' 0, 1 and 2, with nmStatus as the text and kdStatus as the value.
            If drStatusLokasiHD.Length > 0 Then
                .Items.Clear()
                For i = 1 To drStatusLokasiHD.Length
                    .Items.Add(New ListItem(CType(drStatusLokasiHD(i - 1)("nmStatus"), String).Trim, CType(drStatusLokasiHD(i - 1)("kdStatus"), String).Trim))
                Next
            End If
        End With
    End Sub

    Private Function ReadQueryString() As Boolean

    End Function
    Private Sub prepareScreen()
        txtKodeGudang.Text = String.Empty
        txtNamaGudang.Text = String.Empty
        txtAlamat.Text = String.Empty
        txtTelepon.Text = String.Empty
        txtKodeAccount.Text = String.Empty
        ' Resets the numeric field to the same "0.00" text that _Open shows when no record is
        ' found.
        txtAmmGudang.Text = "0.00"
        ' With the code now empty, the grid is bound to the Lokasi rows selected for an empty
        ' code.
        UpdateViewGridLokasi()
        CommonFunction.Focus(Me, txtKodeGudang.ClientID)


    End Sub
    Public Function IsLastPageDataGrid() As Boolean
        ' Returns True only on the grid's last page: with 3 pages, index 2 gives 2 + 1 = 3 =
        ' PageCount, which is True, and index 1 gives False.
        If gridLokasi.CurrentPageIndex + 1 = gridLokasi.PageCount Then Return True Else Return False
    End Function

    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus)
        ' Does nothing for a blank code, so navigation needs a starting code.
        If Len(txtKodeGudang.Text.Trim) = 0 Then Exit Sub
        Dim objGudang As New DRAVANIX.BussinessRules.gudang
        With objGudang
            .KdGudang = Trim(txtKodeGudang.Text)

            If .SelectOne(recStatus).Rows.Count > 0 Then
                ' For next or previous, SelectOne fills the object with a neighbouring record, so
                ' the code box is updated to that record's key. For the current record, the typed
                ' code is left as the user entered it.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    txtKodeGudang.Text = .KdGudang.Value.Trim
                End If
                txtNamaGudang.Text = .NmGudang.Value.Trim
                txtAlamat.Text = .Alamat.Value.Trim
                txtTelepon.Text = .Telepon.Value.Trim
                txtKodeAccount.Text = .AccGudang.Value.Trim
                txtAmmGudang.Text = Format(.AmmGudang.Value, "#,##0.00")
                chkDiscontinue.Checked = .Discontinue.Value
            Else
                ' At the first or last record, navigation leaves the screen unchanged and skips
                ' the grid refresh.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    .Dispose()
                    Exit Sub
                End If
                ' An unknown code in CurrentRecord mode keeps the typed code and clears the other
                ' fields, so the screen is ready for a new record that _save will insert.
                txtNamaGudang.Text = String.Empty
                txtAlamat.Text = String.Empty
                txtTelepon.Text = String.Empty
                txtKodeAccount.Text = String.Empty
                txtAmmGudang.Text = "0.00"
                chkDiscontinue.Checked = False
            End If
            .Dispose()
        End With

        UpdateViewGridLokasi()
    End Sub

    Private Sub _deleteGudang()
        If Len(txtKodeGudang.Text.Trim) = 0 Then Exit Sub
        Dim objGudang As New DRAVANIX.BussinessRules.gudang
        With objGudang

            .KdGudang = txtKodeGudang.Text
            ' The header is deleted only when removing its Lokasi rows returns True, and the
            ' screen is cleared only when that delete also succeeds.
            If _deleteByKdGudang() Then
                If .Delete() Then prepareScreen()
            End If
            .Dispose()
        End With
    End Sub

    Private Sub _save()
        Page.Validate()
        If Not Page.IsValid Then Exit Sub
        Dim objGudang As New DRAVANIX.BussinessRules.gudang
        Dim _blnIsUpdate As Boolean = False
        With objGudang
            .KdGudang = Trim(txtKodeGudang.Text)
            ' The existence check uses the trimmed code as typed, before the upper-casing below,
            ' and its result decides between Update and Insert.
            _blnIsUpdate = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            .KdGudang = Trim(Me.txtKodeGudang.Text.ToUpper)
            .NmGudang = UCase(Trim(txtNamaGudang.Text))
            .Alamat = Trim(txtAlamat.Text)
            .Telepon = Trim(txtTelepon.Text)
            .AccGudang = Trim(txtKodeAccount.Text)
            ' A value that cannot be read as a Decimal makes this conversion throw, and nothing is
            ' saved.
            .AmmGudang = CType(txtAmmGudang.Text.Trim, Decimal)
            .Discontinue = chkDiscontinue.Checked

            If _blnIsUpdate Then .Update() Else .Insert()
            .Dispose()
        End With
        ' Reloading shows the values as stored, for example the upper-cased name, and rebinds the
        ' grid.
        _Open(DRAVANIXRecStatus.CurrentRecord)
    End Sub
    Private Sub _deleteLokasi(ByVal locationID As String)

        Dim objLokasi As New Lokasi
        With objLokasi
            .KdGudang = Trim(Me.txtKodeGudang.Text)
            .KdLokasi = Trim(locationID)
            .Delete()
            .Dispose()
        End With
        ' Rebinds from the database, which also replaces the sorted view held in Session.
        UpdateViewGridLokasi()
    End Sub

    Private Function _deleteByKdGudang() As Boolean
        Dim objLokasi As New Lokasi
        With objLokasi
            .KdGudang = Trim(Me.txtKodeGudang.Text)
            If .DeleteByKdGudang() Then
                .Dispose()
                ' When DeleteByKdGudang fails, no Return runs and the function yields the Boolean
                ' default, False.
                Return True
            Else
                .Dispose()
            End If
        End With
    End Function

    Private Sub AddNewLokasi()
        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        ' Saves the header first, so the gudang row exists before a Lokasi row is written under
        ' its code.
        _save()
        Dim objLokasi As New Lokasi
        Dim _blnSuccessAdd As Boolean = False
        Dim _blnIsUpdate As Boolean = False
        With objLokasi
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(Lokasi_AddNewRow_txtKodeLokasi.Text)
            ' Decides between update and insert from the code as typed, before upper-casing.
            ' Because "Edit" disables the key box, an edited row always finds its existing record.
            _blnIsUpdate = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            .KdGudang = Trim(txtKodeGudang.Text.ToUpper)
            .KdLokasi = Trim(Lokasi_AddNewRow_txtKodeLokasi.Text.ToUpper)
            .NmLokasi = Trim(Lokasi_AddNewRow_txtNamaLokasi.Text)
            ' Non-numeric lead-time text makes these conversions throw before anything is written.
            .leadtime = CType(Lokasi_AddNewRow_txtLeadtime.Text, Double)
            .LeadTimeMax = CType(Lokasi_AddNewRow_txtLeadtimeMax.Text, Double)
            ' Parses with the same "dd-MM-yyyy" pattern used to fill the box, for example
            ' "05-03-2024".
            .TglMulai = CommonFunction.CDate(Trim(Lokasi_AddNewRow_txtTglMulai.Text), "dd-MM-yyyy")
            .kdStatus = Lokasi_AddNewRow_ddlStatusLokasi.SelectedItem.Value
            .Konsinyasi = Lokasi_AddNewRow_chkKonsinyasi.Checked
            .Temporari = Lokasi_AddNewRow_chkTemporari.Checked
            .discontinue = Lokasi_AddNewRow_chkDiscontinue.Checked


            If _blnIsUpdate Then
                _blnSuccessAdd = .Update()
                ' An update closes the panel, while an insert leaves it open and, on success,
                ' clears it for the next row.
                CommonFunction.ShowPanel(panelLokasiAddNewRow, False)
            Else
                _blnSuccessAdd = .Insert()
            End If
            If _blnSuccessAdd Then
                UpdateViewGridLokasi()
                LokasiPrepareScreen()
            End If
            .Dispose()
        End With
    End Sub

    Private Sub UpdateViewGridLokasi()
        Dim dtLokasi As DataTable
        Dim objLokasi As New Lokasi
        With objLokasi
            .KdGudang = Trim(txtKodeGudang.Text)
            dtLokasi = .SelectByKdGudang()
            .Dispose()
        End With
        gridLokasi.DataSource = dtLokasi.DefaultView
        gridLokasi.DataBind()


        ' A fresh DefaultView has no sort applied, but SortExp and SortDir stay in Session, so the
        ' next header click still toggles from the last column and direction.
        Session("DictatedDV") = dtLokasi.DefaultView

    End Sub
    Private Sub LokasiPrepareScreen()
        Lokasi_AddNewRow_txtKodeLokasi.Text = String.Empty
        Lokasi_AddNewRow_txtNamaLokasi.Text = String.Empty
        Lokasi_AddNewRow_txtLeadtime.Text = "1"
        Lokasi_AddNewRow_txtLeadtimeMax.Text = "1"
        Lokasi_AddNewRow_txtTglMulai.Text = Format(DateTime.Now, "dd-MM-yyyy")
        Lokasi_AddNewRow_chkKonsinyasi.Checked = False
        Lokasi_AddNewRow_chkTemporari.Checked = False
        Lokasi_AddNewRow_chkDiscontinue.Checked = False

    End Sub
    Private Sub gridLokasi_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridLokasi.SortCommand
        Dim sortExp As String = CStr(Session("SortExp"))
        Dim sortDir As String = CStr(Session("SortDir"))

        ' A new column starts ascending, and a repeat click flips the direction. For example, with
        ' nothing stored, clicking nmLokasi gives "nmLokasi asc", and clicking it again gives
        ' "nmLokasi desc".
        If (sortExp <> e.SortExpression) Then
            sortExp = e.SortExpression
            sortDir = "asc"
        Else
            If sortDir = "asc" Then
                sortDir = "desc"
            Else
                sortDir = "asc"
            End If
        End If

        Session("SortExp") = sortExp
        Session("SortDir") = sortDir

        BindDataGrid(sortExp & " " & sortDir)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)

        ' Depends on UpdateViewGridLokasi having stored a view earlier in this session, because
        ' the grid is not queried again here.
        Dim objDataView As DataView = CType(Session("DictatedDV"), DataView)

        ' An empty expression rebinds the stored view in its current order.
        If sortExpression.Length > 0 Then
            objDataView.Sort = sortExpression
            ' Make the view available to other callers
            Session("DictatedDV") = objDataView
        End If

        ' bind the grid
        gridLokasi.DataSource = objDataView
        gridLokasi.DataBind()
    End Sub
#End Region

End Class
End Namespace
