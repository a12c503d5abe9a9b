' Renders a toolbar of link buttons (New, Save, Delete, Approve, Void, Previous, Next, Print)
' whose states follow a permission row, and reports each click to the host as one event that
' carries the item. The host sets UserGroupID and MenuID, then calls setAuthorizationToolbar. That
' method reads one permission row, sets hidden checkboxes and button states, and copies each flag
' into ViewState. Later, the default EnableButton property and the TB_ properties read those flags
' through _isAllowed, so the permissions carry across postbacks without another query. On first
' load the control asks EnableButton to turn the guarded buttons on, and each one it is allowed to
' enable gets a browser confirm prompt.
Imports System.Web.UI.WebControls

Public MustInherit Class CSSToolbar
    Inherits DRAVANIX.Web.ModuleBase

    Private _IsValid As Boolean = False
    ''' <summary>
    ''' Both keys are trimmed before the permission query. They default to an empty string rather
    ''' than Nothing, so the Trim calls in setAuthorizationToolbar only fail if a caller assigns
    ''' Nothing through the property.
    ''' </summary>
    Private _UserGroupID As String = String.Empty
    Private _MenuID As String = String.Empty

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request. On postbacks the buttons keep the states carried in view
        ' state instead of being switched back on.
        If Not IsPostBack Then
            _registerPopUpToolbarClientScript()
        End If
    End Sub

    ''' <summary>
    ''' Must run after UserGroupID and MenuID are set. It does nothing when no logged-on user is
    ''' cached, which leaves the buttons and checkboxes as declared. Exactly one matching permission
    ''' row is required: zero or several rows throw the access-denied exception, which the host page
    ''' must handle. CBool on a DBNull flag column throws InvalidCastException.
    ''' </summary>
    Public Sub setAuthorizationToolbar()
        If Not Me.MB_CacheLoggedOnUser Is Nothing Then
            Dim otorisasi As New BussinessRules.UserGroupMenu
            With otorisasi
                .UserGroupID = _UserGroupID.Trim
                .MenuID = _MenuID.Trim
            End With
            ' The DataView is used only to count the rows returned for the trimmed group and menu
            ' pair and to index the single row.
            Dim dv As DataView = New DataView(otorisasi.SelectOtorisasiMenuByUserGroupIDMenuID)
            If dv.Count = 1 Then

                If CBool(dv(0).Item("IsAllowAdd")) Then
                    chkIsAllowAdd.Checked = True
                    lbtnNew.Enabled = True
                Else
                    chkIsAllowAdd.Checked = False
                    lbtnNew.Enabled = False
                End If
                ' Storing each flag lets _isAllowed and the TB_ properties answer from ViewState
                ' on later requests without repeating the query.
                ViewState("IsAllowAdd") = chkIsAllowAdd.Checked

                If CBool(dv(0).Item("IsAllowEdit")) Then
                    chkIsAllowEdit.Checked = True
                Else
                    chkIsAllowEdit.Checked = False
                End If
                ViewState("IsAllowEdit") = chkIsAllowEdit.Checked

                ' Save serves both adding and editing, so either flag enables it. For example,
                ' with IsAllowAdd False and IsAllowEdit True, New is disabled but Save stays
                ' enabled. Edit has no button of its own.
                If chkIsAllowAdd.Checked Or chkIsAllowEdit.Checked Then
                    lbtnSave.Enabled = True
                Else
                    lbtnSave.Enabled = False
                End If

                If CBool(dv(0).Item("IsAllowDelete")) Then
                    chkIsAllowDelete.Checked = True
                    lbtnDelete.Enabled = True
                Else
                    chkIsAllowDelete.Checked = False
                    lbtnDelete.Enabled = False
                End If
                ViewState("IsAllowDelete") = chkIsAllowDelete.Checked

                If CBool(dv(0).Item("IsAllowApprove")) Then
                    chkIsAllowApprove.Checked = True
                    lbtnApprove.Enabled = True
                Else
                    chkIsAllowApprove.Checked = False
                    lbtnApprove.Enabled = False
                End If
                ViewState("IsAllowApprove") = chkIsAllowApprove.Checked

                If CBool(dv(0).Item("IsAllowVoid")) Then
                    chkIsAllowVoid.Checked = True
                    lbtnVoid.Enabled = True
                Else
                    chkIsAllowVoid.Checked = False
                    lbtnVoid.Enabled = False
                End If
                ViewState("IsAllowVoid") = chkIsAllowVoid.Checked

                If CBool(dv(0).Item("IsAllowPrint")) Then
                    chkIsAllowPrint.Checked = True
                    lbtnPrint.Enabled = True
                Else
                    chkIsAllowPrint.Checked = False
                    lbtnPrint.Enabled = False
                End If
                ViewState("IsAllowPrint") = chkIsAllowPrint.Checked
            Else
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            End If
            dv = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Prefers the value that setAuthorizationToolbar stored. If that key was never written to
    ''' ViewState, as before any authorization, it falls back to the checkbox's current Checked
    ''' state from markup.
    ''' </summary>
    Private Function _isAllowed(ByVal key As String, ByVal chk As CheckBox) As Boolean
        Dim stored As Object = ViewState(key)
        If stored Is Nothing Then
            Return chk.Checked
        End If
        Return CBool(stored)
    End Function

    ''' <summary>
    ''' Requests enabling of Save, Delete, Approve, Void and Print through the default property.
    ''' Each call therefore goes through the permission check and confirm-prompt wiring in
    ''' EnableButton's setter. New, Previous and Next are left as declared.
    ''' </summary>
    Private Sub _registerPopUpToolbarClientScript()
        Me(CSSToolbarItem.tidSave) = True
        Me(CSSToolbarItem.tidDelete) = True
        Me(CSSToolbarItem.tidApprove) = True
        Me(CSSToolbarItem.tidVoid) = True
        Me(CSSToolbarItem.tidPrint) = True

    End Sub

    ''' <summary>
    ''' As the default property, both Me(item) = value here and toolbar(item) from the host route
    ''' through it. The getter returns False for an item outside the listed cases, because that is
    ''' the default for a Boolean return.
    ''' </summary>
    Default Public Property EnableButton(ByVal item As CSSToolbarItem) As Boolean
        Get
            Select Case item
                Case CSSToolbarItem.tidNew
                    Return lbtnNew.Enabled
                Case CSSToolbarItem.tidSave
                    Return lbtnSave.Enabled
                Case CSSToolbarItem.tidDelete
                    Return lbtnDelete.Enabled
                Case CSSToolbarItem.tidApprove
                    Return lbtnApprove.Enabled
                Case CSSToolbarItem.tidVoid
                    Return lbtnVoid.Enabled
                Case CSSToolbarItem.tidPrevious
                    Return lbtnPrevious.Enabled
                Case CSSToolbarItem.tidNext
                    Return lbtnNext.Enabled
                Case CSSToolbarItem.tidPrint
                    Return lbtnPrint.Enabled
            End Select
        End Get

        Set(ByVal value As Boolean)
            Select Case item
                Case CSSToolbarItem.tidNew
                    lbtnNew.Enabled = value
                Case CSSToolbarItem.tidSave
                    ' For a guarded item, a denied permission makes the whole branch a no-op: the
                    ' button is neither enabled nor disabled, so a denied Save stays as
                    ' setAuthorizationToolbar left it. Enabling adds an OnClick confirm prompt
                    ' that cancels the postback when the user declines. Disabling removes that
                    ' prompt.
                    If _isAllowed("IsAllowAdd", chkIsAllowAdd) Or _isAllowed("IsAllowEdit", chkIsAllowEdit) Then
                        If value Then
                            lbtnSave.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk menyimpan data ini. Apakah Anda yakin?')) return false; return true;")
                        Else
                            lbtnSave.Attributes.Remove("OnClick")
                        End If
                        lbtnSave.Enabled = value
                    End If

                Case CSSToolbarItem.tidDelete
                    If _isAllowed("IsAllowDelete", chkIsAllowDelete) Then
                        If value Then
                            lbtnDelete.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk menghapus data ini. Apakah Anda yakin?')) return false; return true")
                        Else
                            lbtnDelete.Attributes.Remove("OnClick")
                        End If
                        lbtnDelete.Enabled = value
                    End If

                Case CSSToolbarItem.tidApprove
                    If _isAllowed("IsAllowApprove", chkIsAllowApprove) Then
                        If value Then
                            lbtnApprove.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk approval data ini. Apakah Anda yakin?')) return false; return true")
                        Else
                            lbtnApprove.Attributes.Remove("OnClick")
                        End If
                        lbtnApprove.Enabled = value
                    End If

                Case CSSToolbarItem.tidVoid
                    If _isAllowed("IsAllowVoid", chkIsAllowVoid) Then
                        If value Then
                            lbtnVoid.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk membatalkan data ini. Apakah Anda yakin?')) return false; return true")
                        Else
                            lbtnVoid.Attributes.Remove("OnClick")
                        End If
                        lbtnVoid.Enabled = value
                    End If

                ' Previous and Next have no permission flag, so they are set directly.
                Case CSSToolbarItem.tidPrevious
                    lbtnPrevious.Enabled = value

                Case CSSToolbarItem.tidNext
                    lbtnNext.Enabled = value

                Case CSSToolbarItem.tidPrint
                    If _isAllowed("IsAllowPrint", chkIsAllowPrint) Then
                        If value Then
                            lbtnPrint.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk mencetak data ini. Apakah Anda yakin?')) return false; return true")
                        Else
                            lbtnPrint.Attributes.Remove("OnClick")
                        End If
                        lbtnPrint.Enabled = value
                    End If

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the panel that wraps each button. Unlike EnableButton, this setter does not
    ''' consult the stored permissions. For Delete and Void it toggles only the confirm prompt and
    ''' the panel. For Approve it also sets Enabled straight from the value.
    ''' </summary>
    Public Property VisibleButton(ByVal item As CSSToolbarItem) As Boolean
        Get
            Select Case item
                Case CSSToolbarItem.tidNew
                    Return TMPnlNew.Visible
                Case CSSToolbarItem.tidSave
                    Return TMPnlSave.Visible
                Case CSSToolbarItem.tidDelete
                    Return TMPnlDelete.Visible
                Case CSSToolbarItem.tidApprove
                    Return TMPnlApprove.Visible
                Case CSSToolbarItem.tidVoid
                    Return TMPnlVoid.Visible
                Case CSSToolbarItem.tidPrevious
                    Return TMPnlPrevious.Visible
                Case CSSToolbarItem.tidNext
                    Return TMPnlNext.Visible
                Case CSSToolbarItem.tidPrint
                    Return TMPnlPrint.Visible

            End Select
        End Get

        Set(ByVal Value As Boolean)
            Select Case item
                Case CSSToolbarItem.tidNew
                    TMPnlNew.Visible = Value
                Case CSSToolbarItem.tidSave
                    TMPnlSave.Visible = Value
                Case CSSToolbarItem.tidDelete
                    If Value Then
                        lbtnDelete.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk menghapus data ini. Apakah Anda yakin?')) return false; return true")
                    Else
                        lbtnDelete.Attributes.Remove("OnClick")
                    End If
                    TMPnlDelete.Visible = Value
                Case CSSToolbarItem.tidApprove
                    TMPnlApprove.Visible = Value
                    If Value Then
                        lbtnApprove.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk approval data ini. Apakah Anda yakin?')) return false; return true")
                    Else
                        lbtnApprove.Attributes.Remove("OnClick")
                    End If
                    lbtnApprove.Enabled = Value
                Case CSSToolbarItem.tidVoid
                    If Value Then
                        lbtnVoid.Attributes.Add("OnClick", "javascript: if (!confirm('Anda memilih untuk membatalkan data ini. Apakah Anda yakin?')) return false; return true")
                    Else
                        lbtnVoid.Attributes.Remove("OnClick")
                    End If
                    TMPnlVoid.Visible = Value
                Case CSSToolbarItem.tidPrevious
                    TMPnlPrevious.Visible = Value
                Case CSSToolbarItem.tidNext
                    TMPnlNext.Visible = Value
                Case CSSToolbarItem.tidPrint
                    TMPnlPrint.Visible = Value
            End Select
        End Set

    End Property

    ''' <summary>
    ''' Finds the clicked button by comparing ClientID and raises CSSToolbarItemClick with the
    ''' matching item. The cast requires the sender to be a LinkButton; any other sender type throws
    ''' InvalidCastException.
    ''' </summary>
    Private Sub lbtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbtnNew.Click, lbtnSave.Click, lbtnDelete.Click, lbtnApprove.Click, lbtnVoid.Click, lbtnPrint.Click, lbtnPrevious.Click, lbtnNext.Click
        Dim senderObj As String = CType(sender, LinkButton).ClientID
        If senderObj = lbtnNew.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidNew)
        ElseIf senderObj = lbtnSave.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidSave)
        ElseIf senderObj = lbtnDelete.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidDelete)
        ElseIf senderObj = lbtnApprove.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidApprove)
        ElseIf senderObj = lbtnVoid.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidVoid)
        ElseIf senderObj = lbtnPrint.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidPrint)
        ElseIf senderObj = lbtnPrevious.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidPrevious)
        ElseIf senderObj = lbtnNext.ClientID Then
            RaiseEvent CSSToolbarItemClick(sender, CSSToolbarItem.tidNext)
        End If
    End Sub

#Region "Public Property"
    ''' <summary>
    ''' Each TB_ property reports a permission that the host can check before acting on a click. It
    ''' uses the same ViewState-then-checkbox lookup as the button setters, so before authorization
    ''' it reflects the declared checkbox state.
    ''' </summary>
    Public ReadOnly Property TB_IsAllowAdd() As Boolean
        Get
            Return _isAllowed("IsAllowAdd", chkIsAllowAdd)
        End Get
    End Property

    Public ReadOnly Property TB_IsAllowEdit() As Boolean
        Get
            Return _isAllowed("IsAllowEdit", chkIsAllowEdit)
        End Get
    End Property

    Public ReadOnly Property TB_IsAllowDelete() As Boolean
        Get
            Return _isAllowed("IsAllowDelete", chkIsAllowDelete)
        End Get
    End Property

    Public ReadOnly Property TB_IsAllowApprove() As Boolean
        Get
            Return _isAllowed("IsAllowApprove", chkIsAllowApprove)
        End Get
    End Property

    Public ReadOnly Property TB_IsAllowVoid() As Boolean
        Get
            Return _isAllowed("IsAllowVoid", chkIsAllowVoid)
        End Get
    End Property

    Public ReadOnly Property TB_IsAllowPrint() As Boolean
        Get
            Return _isAllowed("IsAllowPrint", chkIsAllowPrint)
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _IsValid
        End Get
    End Property

    ''' <summary>
    ''' Read by setAuthorizationToolbar as the group key of the permission query, so it must be set
    ''' before that call for the lookup to match.
    ''' </summary>
    Public Property UserGroupID() As String
        Get
            Return _UserGroupID
        End Get
        Set(ByVal value As String)
            _UserGroupID = value
        End Set
    End Property

    Public Property MenuID() As String
        Get
            Return _MenuID
        End Get
        Set(ByVal value As String)
            _MenuID = value
        End Set
    End Property
#End Region

#Region "Event"
    ''' <summary>
    ''' Raised once per click, with the item enum as the second argument in place of an EventArgs
    ''' object.
    ''' </summary>
    Public Event CSSToolbarItemClick(ByVal sender As Object, ByVal e As CSSToolbarItem)
#End Region
End Class
