' Maintains aturanpakai records (code, name and description) from one ASP.NET page. On the first
' request Page_Load configures the toolbar, checks module access, clears the form and wires
' client-side lookup scripts. Later requests arrive through the toolbar click handler or the code
' box's TextChanged event. Each operation builds a fresh business-rules object, keys it by the
' trimmed, upper-cased code, runs SelectOne, Insert, Update or Delete, then disposes it. Save
' chooses between insert and update by first checking whether the key already exists.
Option Strict On
Option Explicit On
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.UI
Imports DRAVANIX.SecurityProvider
Imports DRAVANIX.Common
Imports DRAVANIX.Common.TextFormatter
Namespace Web.secure.master.InventoryItem.AturanPakai
Partial Class aturanpakai
    Inherits PageBase
    ''' <summary>
    ''' Serves as both the toolbar menu ID and the access-check key in Page_Load, so both uses
    ''' always refer to the same module.
    ''' </summary>
    Dim MODULE_ID As String = "81015"

#Region " Code Generator "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request; postbacks go straight to the event handlers below.
        If Page.IsPostBack Then Exit Sub
        Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()
        ' Runs after the toolbar is configured; when the module check returns False, the request
        ' stops with the access-denied message.
        If Not Me(MODULE_ID) Then Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        Call CommonFunction.ShowPanel(Me.panelHeader, True)
        ' ReadQueryString has an empty body, so it returns the default False and the form is
        ' always cleared here.
        Dim _flag As Boolean = ReadQueryString()
        If _flag = True Then
        Else
            Call prepareScreen()
        End If

        ' The link opens the lookup dialog for the code box, and each key press in the box passes
        ' its current value to the client-side HookKeyCode routine.
        Me.lbtnKodeAturan.Attributes.Add("OnClick", "ShowDialogAturan('" & Me.txtKodeAturan.ClientID & "');")
        Me.txtKodeAturan.Attributes.Add("OnKeyDown", "HookKeyCode(urlatur,document.getElementById('" & Me.txtKodeAturan.ClientID & "').value,'" & Me.txtKodeAturan.ClientID & "','Kode');")
        CommonFunction.Focus(Me, Me.txtKodeAturan.ClientID)
        DataBind()
    End Sub

    Private Sub txtKodeAturan_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeAturan.TextChanged
        ' Loads the record whose key matches the typed code exactly, then moves focus on so the
        ' name can be edited.
        Call _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        CommonFunction.Focus(Me, Me.txtNamaAturan.ClientID)
    End Sub

    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick

        Select Case e

            Case CSSToolbarItem.tidDelete
                Call _delete()
            Case CSSToolbarItem.tidNew
                Call prepareScreen()
            Case CSSToolbarItem.tidNext
                Call _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                Call _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                Call _update()
        End Select
    End Sub

    Private Function ReadQueryString() As Boolean

    End Function

    Private Sub prepareScreen()
        Me.txtKodeAturan.Text = String.Empty
        Me.txtNamaAturan.Text = String.Empty
        Me.txtKetAturan.Text = String.Empty
        CommonFunction.Focus(Me, Me.txtKodeAturan.ClientID)
    End Sub

    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        ' An empty or blank code does nothing, which leaves the form unchanged.
        If Len(txtKodeAturan.Text.Trim) <= 0 Then Exit Sub

        Dim _bnAturan As New DRAVANIX.BussinessRules.aturanpakai
        With _bnAturan

            .kdAturan = New SqlString(Me.txtKodeAturan.Text.Trim.ToUpper)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                ' Next or Previous can land on a different key, so the code box is overwritten
                ' with it; a CurrentRecord lookup keeps the text the user typed.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Me.txtKodeAturan.Text = .kdAturan.Value.Trim.ToUpper
                End If

                Me.txtNamaAturan.Text = .nmAturan.Value.Trim.ToUpper
                Me.txtKetAturan.Text = .ketAturan.Value.Trim.ToUpper

            Else
                ' Stepping past either end leaves the form as it was, whereas a missed
                ' CurrentRecord lookup clears name and description so a new record can be entered.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    .Dispose()
                    Exit Sub
                End If

                Me.txtNamaAturan.Text = String.Empty
                Me.txtKetAturan.Text = String.Empty

            End If
            .Dispose()
        End With
        _bnAturan = Nothing

    End Sub

    Private Sub _delete()
        ' The form is cleared only when Delete reports success, so a failed delete keeps the
        ' user's values on screen.
        If Len(txtKodeAturan.Text.Trim) = 0 Then Exit Sub

        Dim _bnAturan As New DRAVANIX.BussinessRules.aturanpakai
        With _bnAturan
            .kdAturan = New SqlString(Me.txtKodeAturan.Text.Trim.ToUpper)
            .nmAturan = New SqlString(Me.txtNamaAturan.Text.Trim.ToUpper)
            .ketAturan = New SqlString(Me.txtKetAturan.Text.Trim.ToUpper)
            If .Delete Then
                Call prepareScreen()
            End If
            .Dispose()
        End With
        _bnAturan = Nothing

    End Sub

    Private Sub _update()
        Page.Validate()
        ' Save is abandoned while any page validator fails.
        If Not Page.IsValid Then Exit Sub

        Dim _bnAturan As New DRAVANIX.BussinessRules.aturanpakai
        Dim _flag As Boolean = False
        With _bnAturan

            .kdAturan = New SqlString(Me.txtKodeAturan.Text.Trim.ToUpper)
            ' The existence check decides between Update and Insert; the fields set afterwards
            ' override anything SelectOne loaded into the same object.
            _flag = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

            .kdAturan = New SqlString(Trim(Me.txtKodeAturan.Text.ToUpper))
            .nmAturan = New SqlString(Trim(Me.txtNamaAturan.Text.ToUpper))
            .ketAturan = New SqlString(Trim(Me.txtKetAturan.Text.ToUpper))
            ' Every save stamps the current server time and the logged-on user, trimmed and
            ' upper-cased, so a typed code " ab " is stored as "AB".
            .lupdate = New SqlDateTime(Date.Now())
            .updater = New SqlString(LoggedOnUserID.Trim.ToUpper)

            If _flag Then
                .Update()
            Else
                .Insert()
            End If
            .Dispose()
        End With

        _bnAturan = Nothing


    End Sub


End Class
End Namespace
