' Maintains monthly usage figures for one inventory item, per warehouse, location, month and year.
' The item code comes from the query string on every request and keys every lookup, save and
' delete. Entering a warehouse code looks up its name, fills the location list and loads the grid
' of usage rows. Grid commands and the toolbar open the entry panel, save through an
' insert-or-update decision, or delete rows. After each save or delete, prepareScreen resets month
' and year to the current date and rebinds the grid.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Medinfras.Common

Namespace Web.secure.master.InventoryItem.MasterItem
    Public Class Pemakaian
        Inherits PageBase

#Region " Web Form Designer Generated Code "

        ''' <summary>
        ''' Holds the item code shown on the page, and _update, UpdateViewGridPemakaian and
        ''' _deletebymonth read it back as the item key.
        ''' </summary>
        Protected WithEvents lblKodeBarang As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents lblNamaBarang As Global.System.Web.UI.WebControls.Label
        Protected WithEvents lbtnGudang As Global.System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtGudang As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.Label
        Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlBulan As Global.System.Web.UI.WebControls.DropDownList
        Protected WithEvents ddlTahun As Global.System.Web.UI.WebControls.DropDownList
        Protected WithEvents btnQuery As Global.System.Web.UI.WebControls.Button
        Protected WithEvents txtPemakaian As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.Button
        Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button
        Protected WithEvents panelPemakaian As Global.System.Web.UI.WebControls.Panel
        Protected WithEvents dgPemakaian As Global.System.Web.UI.WebControls.DataGrid
        Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
        Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

#End Region

#Region "Member Variables"
        ''' <summary>
        ''' Item code from query parameter "i", or empty when the parameter is absent; it is
        ''' refilled on every request, postbacks included.
        ''' </summary>
        Private _kodeItem As String
        ''' <summary>
        ''' Menu id passed to the toolbar and to AllowEdit, so Save and Delete follow the user
        ''' group's edit rights for this module.
        ''' </summary>
        Private MODULE_ID As String = "81011"

#End Region

#Region "Page Events"

        Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            '
            ' CODEGEN: This call is required by the ASP.NET Web Form Designer.
            '
            InitializeComponent()
        End Sub
        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Runs before the postback exit so that _kodeItem is set when later event handlers run
            ' on postbacks.
            Dim iStatus As Boolean = ReadQueryString()

            If IsPostBack Then Exit Sub

            CSSToolbar.UserGroupID = LoggedOnUserGroupID
            CSSToolbar.MenuID = MODULE_ID.Trim
            ' Fills thirteen years, from two before the current year to ten after it, and only
            ' while the list is still empty.
            If (ddlTahun.Items.Count = 0) Then
                Dim nval As Integer = Date.Now.Year - 2
                For x As Integer = 0 To 12
                    ddlTahun.Items.Add((nval + x).ToString)
                Next
            End If

            CommonFunction.ShowPanel(panelPemakaian, False)
            ' With an item code only the item labels are filled, and the grid stays empty until a
            ' warehouse is chosen; without one, the defaults are set and the grid is queried with
            ' blank keys.
            If iStatus Then
                _Open()
            Else
                prepareScreen()
            End If
            setToolbarVisibleButton()

            ' Both attributes pass txtGudang's client id, so the client-side lookup writes the
            ' chosen warehouse code back into that textbox.
            lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudang.ClientID & "');")
            txtGudang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & txtGudang.ClientID & "').value,'" & txtGudang.ClientID & "','Kode');")
            CommonFunction.Focus(Me, txtGudang.ClientID)

            ' Binds the whole page after the controls above are set up; this happens only on the
            ' first request.
            DataBind()
        End Sub
        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
            CommonFunction.ShowPanel(panelPemakaian, False)
            setToolbarVisibleButton()
        End Sub
        Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            ' Users without edit rights on MODULE_ID get no save.
            If Not AllowEdit(MODULE_ID) Then Exit Sub
            _update()
        End Sub
        ''' <summary>
        ''' Order matters: the location list must be refilled for the new warehouse before the grid
        ''' query reads its selected location.
        ''' </summary>
        Private Sub txtGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGudang.TextChanged
            _OpenGudang()
            'Populate GudangLokasi
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtGudang.Text, False)
            'QueryData
            UpdateViewGridPemakaian()
        End Sub
        Private Sub btnQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuery.Click
            'QueryData
            UpdateViewGridPemakaian()
        End Sub
        Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLokasi.SelectedIndexChanged
            'QueryData
            UpdateViewGridPemakaian()
        End Sub
        Private Sub grid_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgPemakaian.ItemCommand
            Select Case e.CommandName
                Case "_AddNewRow"
                    CommonFunction.ShowPanel(panelPemakaian, True)
                    CSSToolbar(CSSToolbarItem.tidSave) = True
                    CSSToolbar(CSSToolbarItem.tidDelete) = True
                    '-clear add new row
                    clearAddNewRow()
                Case "Edit"
                    CommonFunction.ShowPanel(panelPemakaian, True)
                    ' The row's month is matched by its displayed text and the year by its value;
                    ' then the row's usage goes into txtPemakaian, so a later save writes back to
                    ' the same key.
                    Dim _bulan As Label = e.Item.FindControl("_lblBulan")
                    Dim _tahun As Label = e.Item.FindControl("_lblTahun")
                    Dim _pemakaian As Label = e.Item.FindControl("_lblPemakaian")

                    CommonFunction.SelectListItemByText(ddlBulan, _bulan.Text)
                    CommonFunction.SelectListItem(ddlTahun, _tahun.Text)
                    txtPemakaian.Text = _pemakaian.Text.Trim

                    CSSToolbar(CSSToolbarItem.tidSave) = True
                    CSSToolbar(CSSToolbarItem.tidDelete) = True
                ' Dropping the user at once if they lack edit rights means no record is deleted.
                Case "__delete"
                    If Not AllowEdit(MODULE_ID) Then Exit Sub
                    Dim _bulan As Label = e.Item.FindControl("_lblBulan")
                    Dim _tahun As Label = e.Item.FindControl("_lblTahun")

                    ' The grid shows the month as text, so ddlBulan is selected by that text to
                    ' get the month code passed to _deletebymonth. This also changes the panel's
                    ' month selection.
                    CommonFunction.SelectListItemByText(ddlBulan, _bulan.Text.Trim)
                    _deletebymonth(ddlBulan.SelectedItem.Value, _tahun.Text)
            End Select
        End Sub

        Private Sub grid_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgPemakaian.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    ' Lookup the Delete ImageButton
                    Dim ibtnDelete As ImageButton = e.Item.FindControl("__ibtnDelete")

                    ' Make sure the Delete ImageButton was found...
                    If Not ibtnDelete Is Nothing Then
                        ' Adds a client-side confirmation to each data row's delete button; a
                        ' false return cancels the postback.
                        ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select
        End Sub

#End Region

        ''' <summary>
        ''' Only Save and Delete can be visible, and only with edit rights; Approve, Print, Void,
        ''' Next and Previous are always hidden.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID)
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidNext) = False
                .VisibleButton(CSSToolbarItem.tidPrevious) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = AllowEdit(MODULE_ID)
            End With
        End Sub
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                '-delete
                Case CSSToolbarItem.tidDelete
                    ' Deletes using only the item code as the criterion; see _delete.
                    _delete()
                    '-add new record
                Case CSSToolbarItem.tidNew
                    ' Opens an empty usage field but keeps whatever month and year are currently
                    ' selected.
                    CommonFunction.ShowPanel(panelPemakaian, True)
                    CSSToolbar(CSSToolbarItem.tidSave) = True
                    CSSToolbar(CSSToolbarItem.tidDelete) = True
                    txtPemakaian.Text = String.Empty
                    '-saving
                Case CSSToolbarItem.tidSave
                    _update()
            End Select
        End Sub

#Region "function"

        ''' <summary>
        ''' Returns True only when "i" has a non-empty value; a missing parameter becomes an empty
        ''' string.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            _kodeItem = Request.QueryString("i")
            If _kodeItem Is Nothing Then _kodeItem = String.Empty
            Return _kodeItem.Length > 0
        End Function
        Private Sub prepareScreen()
            '--default bulan dan tahun select
            CommonFunction.SelectListItem(ddlBulan, Format(Date.Now.Month, "00"))
            CommonFunction.SelectListItem(ddlTahun, Format(Date.Now.Year, "0000"))
            txtPemakaian.Text = String.Empty
            CommonFunction.Focus(Me, txtGudang.ClientID)
            UpdateViewGridPemakaian()
        End Sub
        Private Sub clearAddNewRow()
            '--default bulan dan tahun select
            CommonFunction.SelectListItem(ddlBulan, Format(Date.Now.Month, "00"))
            CommonFunction.SelectListItem(ddlTahun, Format(Date.Now.Year, "0000"))
            txtPemakaian.Text = String.Empty
        End Sub

        ''' <summary>
        ''' Looks up the item and shows its code and a display name; it does nothing when there is
        ''' no item code.
        ''' </summary>
        Private Sub _Open()
            If _kodeItem.Length = 0 Then Exit Sub

            Dim _inventoryItem As New BussinessRules.inventoryItem

            With _inventoryItem
                .KdBarang = New SqlTypes.SqlString(_kodeItem)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.lblKodeBarang.Text = _kodeItem

                    ' When Kadar is above zero, the name is the description, strength and unit,
                    ' joined by spaces and uppercased. For example "Para", "500" and "mg" gives
                    ' "PARA 500 MG". Otherwise only the description is used. CDbl needs Kadar's
                    ' text to be numeric.
                    Me.lblNamaBarang.Text = CStr(IIf(CDbl(.Kadar.ToString) > 0, _
                                        .Nmdesc1.ToString.Trim & " " & .Kadar.ToString.Trim & " " & .Kdsatuan.ToString.Trim, _
                                        .Nmdesc1.ToString.Trim)).ToUpper

                Else
                    ' An unknown item still shows its code, with a blank name.
                    Me.lblKodeBarang.Text = _kodeItem
                    Me.lblNamaBarang.Text = String.Empty
                End If
                .Dispose()

            End With

        End Sub
        ''' <summary>
        ''' Saves one usage row keyed by warehouse, location, item, month and year. Insert or update
        ''' is chosen by whether SelectOne finds that key. Afterwards the screen is reset and the
        ''' grid is reloaded.
        ''' </summary>
        Private Sub _update()
            Dim _Pemakaian As New BussinessRules.Pemakaian
            Dim _bulan As New SqlTypes.SqlString(ddlBulan.SelectedItem.Value.Trim)
            Dim _tahun As New SqlTypes.SqlString(ddlTahun.SelectedItem.Value.Trim)
            Dim __isNewRecord As Boolean = True

            With _Pemakaian
                .KdGudang = New SqlTypes.SqlString(Trim(txtGudang.Text))
                .KdLokasi = New SqlTypes.SqlString(Trim(ddlLokasi.SelectedItem.Value))
                .kdBarang = New SqlTypes.SqlString(Me.lblKodeBarang.Text.Trim.ToUpper)
                .bulan = _bulan
                .tahun = _tahun
                ' No row for the key means the row is new; one or more rows means it exists, so it
                ' is updated.
                __isNewRecord = (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0)

                ' The existence check used the label's code, but the stored item code comes from
                ' the query string.
                .kdBarang = New SqlTypes.SqlString(_kodeItem.Trim.ToUpper)
                .bulan = _bulan
                .tahun = _tahun
                ' A non-numeric entry is saved as 0; for example "abc" or an empty box stores 0,
                ' while "12.5" stores 12.5.
                .pemakaian = New SqlTypes.SqlDouble(CDbl(IIf(IsNumeric(txtPemakaian.Text.Trim), txtPemakaian.Text.Trim, 0)))
                ' Every insert or update stamps the current time and the logged-on user.
                .Lupdate = New SqlTypes.SqlDateTime(Date.Now)
                .updater = New SqlTypes.SqlString(LoggedOnUserID)
                If __isNewRecord Then
                    .Insert_Pemakaian()
                Else
                    .Update_Pemakaian()
                End If
                .Dispose()
            End With
            ' After a save, the month and year return to the current date and the grid is
            ' re-queried.
            prepareScreen()
        End Sub
        ''' <summary>
        ''' Loads the grid with all usage rows for the current warehouse, location and item code.
        ''' </summary>
        Private Sub UpdateViewGridPemakaian()
            Dim _Pemakaian As New BussinessRules.Pemakaian
            Dim _rec As DataTable
            With _Pemakaian
                .KdGudang = New SqlTypes.SqlString(Trim(txtGudang.Text))
                ' With an empty ddlLokasi list SelectedItem is Nothing, so an empty location code
                ' is used.
                Dim _lokasi As String = String.Empty
                If Not ddlLokasi.SelectedItem Is Nothing Then _lokasi = Trim(ddlLokasi.SelectedItem.Value)
                .KdLokasi = New SqlTypes.SqlString(_lokasi)
                .kdBarang = New SqlTypes.SqlString(Trim(Me.lblKodeBarang.Text))
                _rec = .SelectByKdGudangKdLokasiKdBarang()
            End With
            _Pemakaian.Dispose()

            dgPemakaian.DataSource = _rec.DefaultView
            dgPemakaian.DataBind()
        End Sub
        ''' <summary>
        ''' Sets only the item code before Delete, so the warehouse, location, month and year on
        ''' screen are not passed as criteria.
        ''' </summary>
        Private Sub _delete()
            Dim _Pemakaian As New BussinessRules.Pemakaian
            With _Pemakaian
                .kdBarang = New SqlTypes.SqlString(_kodeItem.Trim)
                If .Delete() Then
                    prepareScreen()
                End If
            End With
            _Pemakaian.Dispose()
            ' The screen is reset and the grid refreshed whether or not Delete reported success.
            prepareScreen()
        End Sub
        ''' <summary>
        ''' Deletes the usage row for one month and year in the current warehouse and location.
        ''' </summary>
        Private Sub _deletebymonth(ByVal bulan As String, ByVal tahun As String)
            Dim _Pemakaian As New BussinessRules.Pemakaian
            With _Pemakaian
                .kdBarang = New SqlTypes.SqlString(_kodeItem.Trim)
                .KdGudang = New SqlTypes.SqlString(Trim(txtGudang.Text))
                .KdLokasi = New SqlTypes.SqlString(Trim(ddlLokasi.SelectedItem.Value))
                ' This second assignment replaces the query-string code, so the label's item code
                ' is the criterion actually used.
                .kdBarang = New SqlTypes.SqlString(Trim(lblKodeBarang.Text))
                .bulan = New SqlTypes.SqlString(bulan)
                .tahun = New SqlTypes.SqlString(tahun)
                ' The screen is reset whether the delete succeeds or not, because prepareScreen
                ' also runs after the With block.
                If .DeleteByKdGudangKdLokasiKdBarangBulanTahun Then
                    prepareScreen()
                End If
            End With
            _Pemakaian.Dispose()
            prepareScreen()
        End Sub

        ''' <summary>
        ''' Shows the warehouse name for the typed code, or a blank name when no current record
        ''' matches.
        ''' </summary>
        Private Sub _OpenGudang()

            Dim myClassGudang As New gudang
            With myClassGudang
                .KdGudang = New SqlTypes.SqlString(Trim(txtGudang.Text))
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            myClassGudang.Dispose()
        End Sub
#End Region

    End Class
End Namespace
