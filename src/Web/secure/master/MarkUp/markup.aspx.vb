' Code-behind for a page that maintains markup schemes: a header record (code and name) plus
' detail rows that each tie a minimum and maximum range to a percentage. Page_Load checks module
' permission and wires client scripts. Toolbar clicks, the code textbox and grid commands then
' call the private routines that read and write markupHD and markupDt through the business-rules
' layer. Every change to the code or the detail rows ends in UpdateViewGridMarkUp, which reloads
' the grid and caches its DataView in Session for later sorting.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Runtime.CompilerServices
Imports System.Diagnostics

Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Namespace Web.secure.master.MarkUp
Public Class markup
    Inherits PageBase

    Dim _searchKey As Boolean
    Dim _currentBrowseType As String
    ''' <summary>
    ''' Module key used both for the permission check on every request and as the toolbar's menu id.
    ''' </summary>
    Dim MODULE_ID As String = "81040"

#Region "Web Controls"
    Protected WithEvents lbtnKodeMarkUp As LinkButton
    Protected WithEvents txtKodeMarkup As TextBox
    Protected WithEvents txtNmMarkup As TextBox
    Protected WithEvents rfvNmMarkUp As RequiredFieldValidator
    Protected WithEvents txtFldMinimum As TextBox
    Protected WithEvents txtFldMaximum As TextBox
    Protected WithEvents txtFldPersen As TextBox
    Protected WithEvents MarkUpdt_btnAddNewRow As Button
    Protected WithEvents MarkUpdt_btnDone As Button
    Protected WithEvents panelMarkUpAddNewRow As Panel
    Protected WithEvents gridMarkUp As DataGrid
    Protected WithEvents ValidationSummary As ValidationSummary
    Protected WithEvents rfvKodeMarkUp As RequiredFieldValidator
    Protected WithEvents panelHeader As Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

#Region "Private Methods"
    Protected WithEvents CSSToolbar As DRAVANIX.CSSToolbar

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postback only the permission check runs; the screen is left as posted and the event
        ' handlers do the work.
        If IsPostBack Then
            ' The page's default indexer is asked for this module id, and a False result stops the
            ' request with the access-denied exception.
            If Not Me(MODULE_ID) Then
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            End If
            Exit Sub
        End If

        '//-----Set module ID
        Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        ' The toolbar is set up only on the first request.
        Me.CSSToolbar.MenuID = MODULE_ID.Trim()

        setToolbarVisibleButton()
        '//-----Try to access directly with typing URL in browser.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        '//----- Panel Header
        CommonFunction.ShowPanel(panelHeader, True)
        '//----- panel to add new row of grid
        CommonFunction.ShowPanel(panelMarkUpAddNewRow, False)

        ' A True result skips prepareScreen, so the first view is not cleared or rebound.
        Dim _result As Boolean = ReadQueryString()
        If _result = True Then
            '//-- error while getting query string.
        Else
            '//-- prepare page
            prepareScreen()
        End If

        '//-----cek koneksi clien, mengunakan _DialogSearch atau manual?
        lbtnKodeMarkUp.Attributes.Add("OnClick", "ShowDialogMarkUp('" & txtKodeMarkup.ClientID & "');")
        ' Pressing a key in the code box passes urlbMarkup, the box's current value, its client id
        ' and the literal 'Kode' to the client HookKeyCode function.
        txtKodeMarkup.Attributes.Add("OnKeyDown", "HookKeyCode(urlbMarkup,document.getElementById('" & txtKodeMarkup.ClientID & "').value,'" & txtKodeMarkup.ClientID & "','Kode');")
        '//----- default: code number 
        CommonFunction.Focus(Me, txtKodeMarkup.ClientID)

        ' Binds the page after all setup above, including any grid data set by prepareScreen.
        Me.DataBind()
    End Sub

#Region "Button MarkUp"
    Private Sub txtKodeMarkUpChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeMarkup.TextChanged
        ' Typing a code loads that exact header, with no next or previous move, and reloads its
        ' detail rows.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        CommonFunction.Focus(Me, txtNmMarkup.ClientID)
    End Sub

    Private Sub gridMarkUp_ItemCommand(source As System.Object, e As DataGridCommandEventArgs) Handles gridMarkUp.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            ' Opens the entry panel with empty, enabled fields, ready for a new range.
            Case "_AddNewRow"
                ''//begin insert mode
                CommonFunction.ShowPanel(panelMarkUpAddNewRow, True)
                clearAddNewRow()
                CommonFunction.Focus(Me, txtFldMinimum.ClientID)
            ' The row's minimum and maximum label texts are converted to Decimal on the call to
            ' _deleteMarkUpDt, where they identify the detail row along with the current code.
            Case "__delete"
                Dim _lblMinimum As Label = DirectCast(e.Item.FindControl("_lblMinimum"), Label)
                Dim _lblMaximum As Label = DirectCast(e.Item.FindControl("_lblMaximum"), Label)
                If Not txtKodeMarkup.Text Is Nothing Then
                    _deleteMarkUpDt(txtKodeMarkup.Text, _lblMinimum.Text, _lblMaximum.Text)
                End If
            ' Edit fills the panel from the row's labels and locks minimum and maximum, because
            ' those two values pick which row AddNewBatasMarkUp updates. Only the percentage can
            ' change.
            Case "Edit"
                CommonFunction.ShowPanel(panelMarkUpAddNewRow, True)

                Dim _lblMinimum As Label = DirectCast(e.Item.FindControl("_lblMinimum"), Label)
                Dim _lblMaximum As Label = DirectCast(e.Item.FindControl("_lblMaximum"), Label)
                Dim _lblPersen As Label = DirectCast(e.Item.FindControl("_lblPersen"), Label)

                txtFldMinimum.Text = Trim(_lblMinimum.Text)
                txtFldMaximum.Text = Trim(_lblMaximum.Text)
                txtFldPersen.Text = Trim(_lblPersen.Text)
                txtFldMinimum.Enabled = False
                txtFldMaximum.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' ItemCreated also fires when the grid is rebuilt on postback, so the confirmation script is
    ''' attached each time.
    ''' </summary>
    Private Sub gridMarkUp_ItemCreated(sender As Object, e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridMarkUp.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim _deleteButton As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not _deleteButton Is Nothing Then
                    ' If the client dialog returns false, the click is cancelled and the __delete
                    ' postback is never sent.
                    _deleteButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
            Case Else
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Closes the entry panel and re-enables the fields that Edit disabled.
    ''' </summary>
    Private Sub MarkUp_btnDone_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkUpdt_btnDone.Click
        CommonFunction.ShowPanel(panelMarkUpAddNewRow, False)
        clearAddNewRow()
    End Sub

    Private Sub MarkUp_btnAddNewRow_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkUpdt_btnAddNewRow.Click
        ' The server repeats validation before any write is attempted.
        Page.Validate()
        If Page.IsValid = False Then
            Return

        End If
        AddNewBatasMarkUp()
    End Sub
#End Region

    Private Sub setToolbarVisibleButton()
        '//----- Setting button
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub
#End Region

#Region "CallBack"
    ''' <summary>
    ''' Maps toolbar items to the header actions. Next and Previous move relative to the code
    ''' currently in the code box.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidDelete
                _deleteMarkUp()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                _save()
            Case Else
        End Select
    End Sub

#End Region

#Region "Private Functions"

    Private Function ReadQueryString() As Boolean
        '//----- menangkap penyampaian kode parameter 
    End Function

    ''' <summary>
    ''' Resets the screen for a new header. With the code blank, the grid is rebound for an empty
    ''' code.
    ''' </summary>
    Private Sub prepareScreen()
        txtKodeMarkup.Text = String.Empty
        txtNmMarkup.Text = String.Empty

        UpdateViewGridMarkUp()
        CommonFunction.Focus(Me, txtKodeMarkup.ClientID)
    End Sub

    Private Sub clearAddNewRow()
        txtFldMinimum.Text = String.Empty
        txtFldMinimum.Enabled = True
        txtFldMaximum.Text = String.Empty
        txtFldMaximum.Enabled = True
        txtFldPersen.Text = String.Empty
        txtFldPersen.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads a header relative to the code in the box and refreshes the detail grid. An empty code
    ''' does nothing.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If Len(txtKodeMarkup.Text.Trim) = 0 Then Exit Sub
        Dim markup As New DRAVANIX.BussinessRules.markupHD
        markup.Kdmarkup = Trim(txtKodeMarkup.Text)

        If markup.SelectOne(recStatus).Rows.Count > 0 Then
            ' For Next or Previous, the code box is replaced with the record found. For
            ' CurrentRecord, the typed code is kept.
            If recStatus <> DRAVANIXRecStatus.CurrentRecord Then txtKodeMarkup.Text = markup.Kdmarkup.Value
            txtNmMarkup.Text = markup.Nmmarkup.Value.Trim
        Else
            ' When no Next or Previous record exists, the current screen stays as it was, with no
            ' grid refresh.
            If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                markup.Dispose()
                Exit Sub
            Else
                ' An unknown code with CurrentRecord clears the name but keeps the code, so saving
                ' creates a new header under it.
                txtNmMarkup.Text = String.Empty
            End If
        End If

        markup.Dispose()
        markup = Nothing

        UpdateViewGridMarkUp()
    End Sub

    ''' <summary>
    ''' Removes detail rows before the header.
    ''' </summary>
    Private Sub _deleteMarkUp()

        If Len(txtKodeMarkup.Text.Trim) = 0 Then Exit Sub

        '1. delete dt
        _deleteByKdMarkUp(Trim(txtKodeMarkup.Text))

        '2. delete hd
        Dim markup As New DRAVANIX.BussinessRules.markupHD
        With markup
            .Kdmarkup = txtKodeMarkup.Text
            ' The screen is reset only when the header delete reports success. Otherwise the code
            ' stays and the grid keeps its rows.
            If .Delete Then
                prepareScreen()
            End If
        End With
        markup.Dispose()
        markup = Nothing
    End Sub

    ''' <summary>
    ''' Upserts the header and then reloads it.
    ''' </summary>
    Private Sub _save()
        Page.Validate()
        ' If save fails then return (server side back up validation)
        If Not Page.IsValid Then Exit Sub

        Dim markup As New DRAVANIX.BussinessRules.markupHD
        Dim _result As Boolean = False
        With markup
            .Kdmarkup = Trim(txtKodeMarkup.Text)
            ' Existence is checked with the trimmed code as typed.
            _result = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            ' The code written is upper-cased, so typing "abc" checks for "abc" but inserts or
            ' updates "ABC".
            .Kdmarkup = Trim(txtKodeMarkup.Text.ToUpper)
            .Nmmarkup = Trim(txtNmMarkup.Text)

            ' Found means update, not found means insert.
            If _result Then
                .Update()
            Else
                .Insert()
            End If
        End With

        markup.Dispose()
        markup = Nothing

        '//-----refresh screen
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ' Delete the item with the given min and max parameter 
    ' -  DeleteMarkUpDt 
    Private Sub _deleteMarkUpDt(ByVal kdmarkup As String, ByVal min As Decimal, ByVal max As Decimal)

        Dim markupDt As New DRAVANIX.BussinessRules.markupDt

        With markupDt
            .Kdmarkup = Trim(kdmarkup)
            .Max_ = max
            .Min_ = min
            .Delete()
        End With

        markupDt.Dispose()
        markupDt = Nothing

        '//-----Refres grid
        UpdateViewGridMarkUp()
    End Sub

    Private Sub _deleteByKdMarkUp(ByVal kdmarkup As String)

        Dim markupDt As New DRAVANIX.BussinessRules.markupDt

        With markupDt
            .Kdmarkup = Trim(kdmarkup)
            ' Removes every detail row under the given code in one call.
            .DeleteByKdMarkUp()
        End With

        markupDt.Dispose()
        markupDt = Nothing
    End Sub

    ' Checks to see if the MarkUp minimum or maximum and add a new one, or update the existing one.  
    Private Sub AddNewBatasMarkUp()
        ' The header is saved first so a detail row always has its header. This also runs
        ' validation and reloads the grid.
        _save()
        '//-----insert/update mode
        Dim _result, _updated As Boolean
        Dim markupDt As New DRAVANIX.BussinessRules.markupDt()
        With markupDt
            _updated = False
            _result = False
            ' The code, max and min are set once to look the row up and again before writing.
            ' Markup is the only new field on the second pass.
            .Kdmarkup = Trim(txtKodeMarkup.Text.ToUpper)
            ' Text is converted to the property's type on assignment, so the validators must have
            ' already rejected non-numeric input.
            .Max_ = txtFldMaximum.Text
            .Min_ = txtFldMinimum.Text

            _result = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            .Kdmarkup = Trim(txtKodeMarkup.Text.ToUpper)
            .Max_ = txtFldMaximum.Text
            .Min_ = txtFldMinimum.Text
            .Markup = txtFldPersen.Text

            ' An existing range is updated and the panel closes, which ends an Edit. A new range
            ' is inserted and the panel stays open for the next row.
            If _result Then
                _updated = .Update()
                CommonFunction.ShowPanel(panelMarkUpAddNewRow, False)
            Else
                _updated = .Insert()
            End If
            ' The grid is refreshed and the fields cleared only after a successful write, so
            ' failed input stays in the panel.
            If _updated = True Then
                UpdateViewGridMarkUp()
                clearAddNewRow()
            End If
        End With
        markupDt.Dispose()
        markupDt = Nothing
    End Sub

    ' Bind the grid, with given where clause and sort expression
    ' and initialise the state management and performs common actions for the page.
    Private Sub UpdateViewGridMarkUp()
        Dim dtb As DataTable

        Dim markUpDt As New DRAVANIX.BussinessRules.markupDt
        With markUpDt
            ' Details are loaded by the trimmed code. A blank code after prepareScreen gives
            ' whatever SelectByKdMarkUp returns for an empty key.
            .Kdmarkup = Trim(txtKodeMarkup.Text)
            dtb = .SelectByKdMarkUp
        End With
        
        markUpDt.Dispose()
        markUpDt = Nothing

        gridMarkUp.DataSource = dtb.DefaultView
        gridMarkUp.DataBind()

        ' Caches the unsorted view so sorting can rebind without running the query again.
        Session("DictatedDV") = dtb.DefaultView
    End Sub

    ' Run when the grid is using paging, sorting, or updating features
    Private Sub gridMarkUp_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridMarkUp.SortCommand
        ' On the first sort, both Session values are empty strings, so any column starts
        ' ascending.
        Dim SortField As String = CStr(Session("SortExp"))
        Dim SortDirection As String = CStr(Session("SortDir"))

        ' Clicking a new column starts ascending. Clicking the same column toggles direction:
        ' "Min_ asc", then "Min_ desc", then "Min_ asc" again.
        If SortField <> e.SortExpression Then
            SortField = e.SortExpression
            SortDirection = "asc"
        Else
            If SortDirection = "asc" Then
                SortDirection = "desc"
            Else
                SortDirection = "asc"
            End If
        End If
        Session("SortExp") = SortField
        Session("SortDir") = SortDirection
        ' Builds a DataView sort string such as "Min_ desc".
        BindDataGrid(SortField & " " & SortDirection)
    End Sub

    ' Sort by the given sort expression, use the DataView in the Session state, and rebind the grid.
    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' Relies on UpdateViewGridMarkUp having stored the view earlier in this session.
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        ' An empty expression keeps the view's current order and only rebinds.
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            '---If the data is reloaded, then make sure to save the DataView back to the Session
            Session("DictatedDV") = dv
        End If

        gridMarkUp.DataSource = dv
        gridMarkUp.DataBind()
    End Sub

#End Region

End Class
End Namespace
