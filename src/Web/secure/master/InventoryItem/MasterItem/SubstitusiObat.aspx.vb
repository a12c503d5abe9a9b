' Maintains the list of substitute items linked to one parent inventory item, whose code comes
' from the query string parameter "i". Page_Load reads that code on every request. On first load
' it shows either the parent's header and substitute grid, or only the grid. The toolbar's New
' button reveals an add panel, where typing an item code fills in its name. The add button inserts
' the link only when SelectOnebyKdBarang finds no row for the parent/substitute codes. Both
' inserts and grid deletes refresh the grid through prepareScreen, and Done hides the panel again.
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports Telerik.Web.UI

Namespace Web.secure.master.InventoryItem.MasterItem
Public Class SubstitusiObat : Inherits PageBase

    ''' <summary>
    ''' Parent item code, refilled from the query string on every request; _Open, the grid load,
    ''' insert and delete all key on it.
    ''' </summary>
    Private _kodeBrg As String
    Private MODULE_ID As String = "81011"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs before the postback check so that _kodeBrg is already set when postback event
        ' handlers such as add or delete run later in the request.
        Dim openByCode As Boolean = ReadQueryString()


        ' On postbacks the remaining first-load setup is skipped and the control event handlers do
        ' the work.
        If IsPostBack Then Exit Sub

        Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = MODULE_ID.Trim
        ShowPanel(panelGenerikAddNewRow, False)

        ' With a code, _Open shows the parent header and then loads the grid; without one,
        ' prepareScreen only clears the inputs and loads the grid.
        If openByCode Then
            _Open()
        Else
            prepareScreen()
        End If

        setToolbarVisibleButton()

        'Set Event Buat Search Barang 
        lbtnKodeBrgGen.Attributes.Add("OnClick", "ShowDialogItemAll('" & AddNewRow_txtKodeBrgGen.ClientID & "');")
        ' The search dialog and key hook are given this text box's client ID so the chosen item
        ' code is written back into it.
        AddNewRow_txtKodeBrgGen.Attributes.Add("OnKeyDown", "HookKeyCode(urlbitemall,document.getElementById('" & _
                                                                                AddNewRow_txtKodeBrgGen.ClientID & "').value,'" & _
                                                                                AddNewRow_txtKodeBrgGen.ClientID & "');")

        Me.DataBind()
    End Sub 

#Region " Set Button Toolbar "
    ''' <summary>
    ''' Called on first load and again after Done, so the hidden buttons stay hidden after the add
    ''' panel closes.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                ShowPanel(Me.panelGenerikAddNewRow, True)
                Me.CSSToolbar(CSSToolbarItem.tidDelete) = True
                AddNewRow_txtKodeBrgGen.Text = String.Empty
                AddNewRow_txtNamaBrgGen.Text = String.Empty
                CommonFunction.Focus(Me, AddNewRow_txtKodeBrgGen.ClientID)
        End Select
    End Sub
#End Region

#Region " Query String / Baca Kode Rekening From Query Stirng "
    ''' <summary>
    ''' Len gives 0 for Nothing as well as for an empty string, so a missing "i" and "?i=" both
    ''' return False, while "?i=A01" returns True.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        _kodeBrg = CType(Request.QueryString("i"), String)
        Return Len(_kodeBrg) > 0
    End Function
#End Region

#Region " prepare / Set Screen For Input "
    Private Sub prepareScreen()
        AddNewRow_txtKodeBrgGen.Text = String.Empty
        AddNewRow_txtNamaBrgGen.Text = String.Empty

        UpdateViewGridGenerik()
    End Sub
#End Region

#Region " Open / Baca Detail Rekening Berdasarkan Kode Rekening "
    Private Sub _Open()
        If Len(_kodeBrg) = 0 Then Exit Sub
        Dim oInventory As New BussinessRules.inventoryItem
        Dim result As Data.DataTable
        Dim ssql As SqlString
        With oInventory
            ssql = _kodeBrg
            .KdBarang = ssql
            result = .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            ' A found item shows its code and its trimmed, upper-cased name. An unknown code is
            ' shown in parentheses with a blank name. Both are HTML-encoded before reaching the
            ' labels.
            If result.Rows.Count > 0 Then
                lblKodeBarang.Text = Server.HtmlEncode(_kodeBrg)
                lblNamaBarang.Text = Server.HtmlEncode(UCase(CType(.Nmdesc1, String).Trim))
            Else
                lblKodeBarang.Text = Server.HtmlEncode("(" & _kodeBrg & ")")
                lblNamaBarang.Text = String.Empty
            End If
            .Dispose()
        End With
        UpdateViewGridGenerik()
    End Sub
    ''' <summary>
    ''' Disposes the business object before binding, using the DataTable it already returned; the
    ''' grid always shows the substitutes of the current _kodeBrg.
    ''' </summary>
    Private Sub UpdateViewGridGenerik()
        Dim oGenerik As New BussinessRules.SubstitusiObat
        Dim result As Data.DataTable
        With oGenerik
            Dim kdBrg As SqlString
            kdBrg = _kodeBrg
            .KdBarang = kdBrg
            result = .SelectOne()
        End With

        oGenerik.Dispose()
        gridGenerik.DataSource = result.DefaultView
        gridGenerik.DataBind()
    End Sub
#End Region

#Region " AddNewRow :  Diagnosis "

    ''' <summary>
    ''' Empty text returns without touching the name box; an unknown code blanks the name instead of
    ''' leaving the previous one.
    ''' </summary>
    Private Sub AddNewRow_txtKodeBrgGen_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtKodeBrgGen.TextChanged
        If Len(AddNewRow_txtKodeBrgGen.Text) = 0 Then Exit Sub
        Dim oInventory As New BussinessRules.inventoryItem
        Dim ssql As SqlString
        Dim result As Data.DataTable
        With oInventory
            ssql = AddNewRow_txtKodeBrgGen.Text
            .KdBarang = ssql
            result = .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            If result.Rows.Count > 0 Then
                AddNewRow_txtNamaBrgGen.Text = UCase(CType(.Nmdesc1, String).Trim)
            Else
                AddNewRow_txtNamaBrgGen.Text = String.Empty
            End If
            .Dispose()
        End With
    End Sub
    Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddNewRow.Click
        Dim oGenerik As New BussinessRules.SubstitusiObat
        Dim ValidKodeRek As Boolean = True
        With oGenerik
            Dim kdBrg As SqlString
            ' The parent code is taken from _kodeBrg, which ReadQueryString fills on every request.
            kdBrg = Trim(_kodeBrg)
            .KdBarang = kdBrg

            kdBrg = AddNewRow_txtKodeBrgGen.Text.Trim
            .KdBrgGenerik = kdBrg


            ' The insert happens only when this lookup returns zero rows. Otherwise a message is
            ' shown and the handler exits before the grid refresh, so the inputs keep their
            ' values.
            ValidKodeRek = (.SelectOnebyKdBarang().Rows.Count = 0)
            If ValidKodeRek = True Then
                .Insert()
            Else
                CommonFunction.MsgBox(Me, "Data Sudah Ada")
                .Dispose()
                Exit Sub
            End If
            .Dispose()
        End With
        ' prepareScreen both blanks the two input boxes and reloads the grid, so the new row
        ' appears.
        gridGenerik.SelectedIndex = -1
        prepareScreen()
        oGenerik.Dispose()
    End Sub
    Private Sub gridGenerik_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridGenerik.ItemCommand
        Dim sender As System.Web.UI.WebControls.Label

        Select Case e.CommandName
            Case "__delete"
                ' The substitute code is read from the row's "_lblSatuanAlt" label. If the row has
                ' no such label, the command does nothing.
                sender = CType(e.Item.FindControl("_lblSatuanAlt"), System.Web.UI.WebControls.Label)
                If Not (sender) Is Nothing Then
                    Dim oGenerik As New BussinessRules.SubstitusiObat
                    With oGenerik
                        Dim kdBrg As SqlString
                        kdBrg = Trim(_kodeBrg)
                        .KdBarang = kdBrg

                        kdBrg = sender.Text.Trim
                        .KdBrgGenerik = kdBrg

                        ' The grid is reloaded after the delete whether or not Delete reports
                        ' success; on success prepareScreen simply runs twice.
                        If .Delete Then
                            prepareScreen()
                        End If
                        .Dispose()
                    End With
                    gridGenerik.SelectedIndex = -1
                    prepareScreen()
                End If
        End Select
    End Sub

    Private Sub gridGenerik_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridGenerik.ItemCreated

        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim butDel As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not butDel Is Nothing Then
                    ' The client-side confirmation's return value decides whether the delete
                    ' postback goes ahead.
                    butDel.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Closes the add panel and restores the first-load toolbar state.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ShowPanel(Me.panelGenerikAddNewRow, False)
        setToolbarVisibleButton()
    End Sub
End Class
End Namespace
