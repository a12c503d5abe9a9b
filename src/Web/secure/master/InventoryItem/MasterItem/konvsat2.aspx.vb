' Lets a user maintain the alternate-unit conversion factors of one inventory item, whose code
' comes from the "i" query-string value. Each request reloads that code, and on the first request
' the page also sets toolbar security, hides the edit panel and shows the item header and the
' factor grid. Picking a grid row or typing a unit code fills the edit panel through _openSatuan,
' which reads the unit name and any stored factor. Saving goes through _update and deleting
' through _delete. Both then call prepareScreen, which clears the inputs and rebinds the grid.
#Region " Imports "
Imports System.Data
Imports DRAVANIX.Common.Math
Imports DRAVANIX.Common.ProcessNull
Imports DRAVANIX.Common.Web.WebFormName
Imports DRAVANIX.Web.UserAccessRight
#End Region

Namespace Web.secure.master.InventoryItem.MasterItem
Partial Public Class konvsat2
    Inherits PageBase

#Region " Class Member Declarations "
    ''' <summary>
    ''' Item code for the current request. It is a plain field, so it does not survive a postback
    ''' and is reset from the query string on every Load.
    ''' </summary>
    Private _kodeBrg As String
    Dim MODULE_ID As String = "81011"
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

#Region " Control Handlers "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on postbacks too, because the later handlers (_update, _delete, _openSatuan)
        ' filter by _kodeBrg. Load runs before control and toolbar events, so the field is set
        ' before those handlers use it.
        Dim _openParamPass As Boolean = Me.ReadQueryString()
        If Not IsPostBack Then
            ' The toolbar uses the user group and module id to decide which buttons this user may
            ' use.
            Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID 'Check Security Group
            Me.CSSToolbar.MenuID = MODULE_ID.Trim 'Check Security Group

            CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, False)

            ' Without an item code, the item header labels stay blank and only the inputs are
            ' reset and the grid bound.
            If _openParamPass Then
                Me._Open()
            Else
                Me.prepareScreen()
            End If
            Me.lbtnKodeSatuan.Attributes.Add("OnClick", "ShowDialogSatuan('" & AddNewRow_txtKodeSatuan.ClientID & "');")
            Me.AddNewRow_txtKodeSatuan.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsatuan,document.getElementById('" & AddNewRow_txtKodeSatuan.ClientID & "').value,'" & AddNewRow_txtKodeSatuan.ClientID & "','Kode');")

            DataBind()
        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, False)
    End Sub

    Private Sub txtSatuan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeSatuan.TextChanged
        Me._openSatuan()

    End Sub
    Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        Me._update()

    End Sub
    ''' <summary>
    ''' The "_lblSatuanAlt" label in the clicked row holds the unit code that, together with
    ''' _kodeBrg, identifies the record.
    ''' </summary>
    Private Sub grid_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridKonvSat.ItemCommand
        Select Case e.CommandName
            Case "select"
                ' Opens the edit panel on the chosen row, reloading its unit name and factor from
                ' the database rather than from the grid cells.
                CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, True)
                Dim lblKodeSatuan As Label = CType(e.Item.FindControl("_lblSatuanAlt"), Label)
                If Not lblKodeSatuan Is Nothing Then
                    AddNewRow_txtKodeSatuan.Text = Trim(lblKodeSatuan.Text)
                    Me._openSatuan()
                    Me.CSSToolbar.EnableButton(CSSToolbarItem.tidSave) = True
                    Me.CSSToolbar.EnableButton(CSSToolbarItem.tidDelete) = True
                End If
                CommonFunction.Focus(Me, AddNewRow_txtKodeSatuan.ClientID)
            Case "__delete"
                Dim lblKodeSatuan As Label = CType(e.Item.FindControl("_lblSatuanAlt"), Label)
                If Not lblKodeSatuan Is Nothing Then
                    Me._delete(lblKodeSatuan.Text)
                End If
        End Select
    End Sub
    Private Sub grid_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridKonvSat.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                ' The client confirm returns false when the user cancels, which stops the
                ' postback, so __delete only arrives once the user has confirmed.
                Dim deleteButton As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not deleteButton Is Nothing Then
                    deleteButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select

    End Sub

#Region " Toolbar Event Handlers "
    Private Sub mdlToolbar_commandBarClick(ByVal sender As System.Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        ' tidPrevious and tidPrint are matched but do nothing.
        Select Case e
            Case CSSToolbarItem.tidPrevious
            Case CSSToolbarItem.tidDelete
                ' Deletes the unit currently typed in the panel, which is not necessarily a grid
                ' row.
                Me._delete(Me.AddNewRow_txtKodeSatuan.Text)
            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, True)
                Me.CSSToolbar.EnableButton(CSSToolbarItem.tidSave) = True
                Me.CSSToolbar.EnableButton(CSSToolbarItem.tidDelete) = True
                Me.AddNewRow_txtFaktor.Text = String.Empty
                Me.AddNewRow_txtKodeSatuan.Text = String.Empty
                Me.AddNewRow_txtFaktor.Text = "0.00"
            Case CSSToolbarItem.tidPrint
            Case CSSToolbarItem.tidPrint
            Case CSSToolbarItem.tidSave
                Me._update()
        End Select
    End Sub

#End Region


#End Region

#Region " Custom Method Declarations: UI Display "
    Private Function ReadQueryString() As Boolean
        Me._kodeBrg = Request.QueryString("i")
        ' Len of a missing value is 0 in Visual Basic, so an absent or empty "i" returns False.
        Return Len(_kodeBrg) > 0
    End Function

    Private Sub prepareScreen()
        Me.AddNewRow_txtKodeSatuan.Text = String.Empty
        Me.AddNewRow_txtNamaSatuan.Text = String.Empty
        Me.AddNewRow_txtFaktor.Text = "0.00"
        Me.UpdateViewGridKonvSat()
    End Sub
    Private Sub _Open()

        If Len(_kodeBrg) = 0 Then Exit Sub
        Dim bo As New DRAVANIX.BussinessRules.inventoryItem
        Dim sqlKodeBrg As SqlTypes.SqlString = New SqlTypes.SqlString(_kodeBrg)
        With bo
            .KdBarang = sqlKodeBrg
            ' After SelectOne finds a row, the business object's properties such as Nmdesc1 hold
            ' that row's values.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.lblKodeBarang.Text = "<B>" & Server.HtmlEncode(_kodeBrg) & "</B>"
                Me.lblNamaBarang.Text = UCase(.Nmdesc1.Value.Trim)
            Else
                ' Parentheses around the code mark an item that was not found, and the name is
                ' left empty.
                Me.lblKodeBarang.Text = "<B>(" & Server.HtmlEncode(_kodeBrg) & ")</B>"
                Me.lblNamaBarang.Text = String.Empty
            End If
            .Dispose()
        End With
        bo = Nothing

        ' update viewdatagid header
        Me.UpdateViewGridKonvSat()

    End Sub

    Private Sub _openSatuan()
        'Untuk info mengenai nama satuan
        Dim boStdField As New DRAVANIX.BussinessRules.stdfield(Common.HisConfiguration.ConnectionString)
        With boStdField
            .Kdfield = New SqlTypes.SqlString("SATUAN")
        End With
        Dim dtInfoSatuan As DataTable = boStdField.SelectByKdField
        Dim pRows() As DataRow
        ' Single quotes are doubled for the DataTable filter syntax, so a code O'K becomes the
        ' filter kduser='O''K'.
        pRows = dtInfoSatuan.Select("kduser='" & Replace(Trim(Me.AddNewRow_txtKodeSatuan.Text), "'", "''") & "'")
        If pRows.Length > 0 Then
            Me.AddNewRow_txtNamaSatuan.Text = GetString(pRows(0)("nmkduser"))
        Else
            Me.AddNewRow_txtNamaSatuan.Text = String.Empty
        End If

        Dim FaktorBO As New DRAVANIX.BussinessRules.faktor
        ' cek apakah sudah ada kode nama satuan di database
        FaktorBO.KdBarang = New SqlTypes.SqlString(Trim(_kodeBrg))
        FaktorBO.Satuanalt = New SqlTypes.SqlString(Trim(Me.AddNewRow_txtKodeSatuan.Text))
        If FaktorBO.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            ' A stored factor of 1234.5 is shown as "1,234.50".
            Me.AddNewRow_txtFaktor.Text = Format(FaktorBO.Faktor.Value, "#,##0.00")
        Else
            ' A unit with no stored factor for this item shows "0.00" and will be inserted on
            ' save.
            Me.AddNewRow_txtFaktor.Text = "0.00"
        End If
        FaktorBO.Dispose()

        boStdField.Dispose()
        boStdField = Nothing
        FaktorBO = Nothing

    End Sub

    Private Sub _update()
        ' No item code means there is no key to save under, so nothing is written.
        If Len(_kodeBrg) = 0 Then Exit Sub
        Dim bo As New DRAVANIX.BussinessRules.faktor

        Dim sqlKdSat As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(Me.AddNewRow_txtKodeSatuan.Text))

        Dim isNew As Boolean = True
        ' cek apakah sudah ada kode nama bahan di database
        With bo
            .KdBarang = New SqlTypes.SqlString(Trim(_kodeBrg))
            .Satuanalt = sqlKdSat
            ' The pair (item code, unit code) is the record key, and its existence decides between
            ' Insert and Update.
            isNew = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0)
        End With

        Dim fkt As Double
        ' Non-numeric text such as "abc" is saved as 0. Under a culture with comma grouping, the
        ' formatted "1,234.50" written by _openSatuan reads back as 1234.5.
        If IsNumeric(Me.AddNewRow_txtFaktor.Text) Then fkt = CDec(AddNewRow_txtFaktor.Text) Else fkt = 0
        With bo
            .KdBarang = New SqlTypes.SqlString(Trim(_kodeBrg.ToUpper))
            .Satuanalt = sqlKdSat
            .Faktor = New SqlTypes.SqlDouble(fkt)
            If isNew Then
                .Insert()
            Else
                .Update()
            End If
            .Dispose()
        End With
        bo = Nothing

        ' Clears the grid selection before prepareScreen empties the inputs and rebinds the grid
        ' with the saved change.
        Me.gridKonvSat.SelectedIndex = -1
        'update viewdatagid header
        Me.prepareScreen()

    End Sub

    Private Sub UpdateViewGridKonvSat()
        Dim KonvSat As New DRAVANIX.BussinessRules.faktor
        Dim dt As DataTable

        With KonvSat
            .KdBarang = New SqlTypes.SqlString(Trim(_kodeBrg))
            ' All conversion rows of the item, one per alternate unit.
            dt = .SelectBykdBarang
        End With

        KonvSat.Dispose()
        KonvSat = Nothing

        ' The DataTable is still used after the business object is disposed, because only its
        ' DefaultView is bound here.
        Me.gridKonvSat.DataSource = dt.DefaultView
        Me.gridKonvSat.DataBind()

    End Sub

    Private Sub _delete(ByVal kdSatuan As String)

        Dim FaktorBO As New DRAVANIX.BussinessRules.faktor

        With FaktorBO
            .KdBarang = New SqlTypes.SqlString(Trim(_kodeBrg))
            .Satuanalt = New SqlTypes.SqlString(Trim(kdSatuan))
            ' Delete is keyed on the same (item, unit) pair as the Insert and Update in _update.
            If .Delete Then
                Me.prepareScreen()
            End If
            .Dispose()
        End With

        Me.gridKonvSat.SelectedIndex = -1

        FaktorBO = Nothing

        ' update view
        Me.prepareScreen()

    End Sub

#End Region

End Class
End Namespace
