' Maintains the inventory items, each with a quantity and unit, that are linked to one service
' code read from query string "p". The header panel shows the service and a grid of its linked
' items. Selecting a grid row opens the add-row panel, where quantity and unit are edited and
' saved by _update; deleting a row removes that link. Choosing an entry in the search list
' switches to a checklist panel, where several inventory items can be ticked and saved in one
' batch. Every handler depends on _kodePelayanan, which Page_Load re-reads from the URL on each
' request because page fields do not survive a postback.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Text

Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.SystemFrameWork
Imports System.Web.UI.WebControls


Namespace Web.secure.master.TarifObat
Partial Class tarifObat
    Inherits PageBase

#Region " Property "


    ''' <summary>
    ''' Service code that keys every lookup, insert, update and delete. ReadQueryString refills it
    ''' on each request.
    ''' </summary>
    Private _kodePelayanan As String

#End Region

#Region " CodeBehind Generator Web Form Designer "

    'NOTE: The following procedure is required by the ASP.NET Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: ASP.NET Web Form Designer requires this call.
        'Do not remove it.
        InitializeComponent()
    End Sub

#End Region

#Region " on Page "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on postbacks too, not only on the first load. Without it, the update, delete and
        ' save handlers would run with an empty service key.
        Dim _hasQueryString As Boolean = Me.ReadQueryString()

        If Not IsPostBack Then

            ' On the first visit only the header panel is visible. The add-row panel opens on a
            ' grid "select", and the checklist panel opens from the search list.
            CommonFunction.ShowPanel(Me.pnlHeader, True)
            CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
            CommonFunction.ShowPanel(Me.pnlCheckList, False)

            ' With a code, _Open fills the labels and binds the grid. Without one, prepareScreen
            ' clears the inputs and binds the grid for an empty code.
            If _hasQueryString Then

                _Open()

            Else

                prepareScreen()

            End If

            ' The dialog script receives the text box's ClientID so it can write the chosen item
            ' code into it. A change to that box is then handled by _openInventory on postback.
            Me.lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" & Me.ROP_AddNewRow_txtKodeBarang.ClientID & "');")

            _GetSearchList()

            ' The whole page is data-bound only on the first load. Postbacks rebind grids
            ' explicitly through updateViewGridTarifObat and UpdateViewgridCheckTarifObat.
            Me.DataBind()

        End If

    End Sub

#End Region

#Region "Panel New Row "

    Private Sub ROP_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_btnDone.Click
        CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
    End Sub
    ''' <summary>
    ''' Fills the item name, the unit list and any quantity already saved for the typed code.
    ''' </summary>
    Private Sub ROP_AddNewRow_txtKodeBarang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_AddNewRow_txtKodeBarang.TextChanged
        _openInventory()
    End Sub

    ''' <summary>
    ''' _update decides between insert and update and ends with prepareScreen, so the inputs are
    ''' cleared and the grid is refreshed before the panel is hidden.
    ''' </summary>
    Private Sub ROP_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_btnAddNewRow.Click
        _update()
        CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
    End Sub

#End Region

#Region "Save , Cancel , Delete"

    ''' <summary>
    ''' Order matters: saveTarifObat throws when nothing is ticked, so the refresh and panel switch
    ''' below run only after a batch has been handed to InsertCheckTarifObat.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.saveTarifObat()
        Me.updateViewGridTarifObat()
        CommonFunction.ShowPanel(Me.pnlHeader, True)
        CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
        CommonFunction.ShowPanel(Me.pnlCheckList, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CommonFunction.ShowPanel(Me.pnlHeader, True)
        CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
        CommonFunction.ShowPanel(Me.pnlCheckList, False)
    End Sub

#End Region

#Region "Grid "
    Private Sub gridCheckTarifObat_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridCheckTarifObat.ItemCreated
        With e
            ' Only data rows contain the "_chkPesan" checkbox. Header and footer items would give
            ' Nothing from FindControl.
            If .Item.ItemType = ListItemType.Item Or .Item.ItemType = ListItemType.AlternatingItem Then
                Dim checkItem As CheckBox = CType(.Item.FindControl("_chkPesan"), CheckBox)
                checkItem.Attributes.Add("OnClick", "javascript:colorRow(this);")
            End If
        End With
    End Sub

    Private Sub gridTarifObat_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridTarifObat.ItemCommand
        Select Case e.CommandName
            Case "select"

                CommonFunction.ShowPanel(Me.panelROPAddNewRow, True)

                ' The code box is locked while an existing row is edited, so the (service, item)
                ' key that _update checks stays the same and the save becomes an update.
                ROP_AddNewRow_txtKodeBarang.Enabled = False

                Dim _kodeBarang As Label = CType(e.Item.FindControl("_lblKodeBarang"), Label)
                Dim _namaBarang As Label = CType(e.Item.FindControl("_lblNamaBarang"), Label)
                Dim _qty As Label = CType(e.Item.FindControl("_lblQty"), Label)
                Dim _satuan As Label = CType(e.Item.FindControl("_lblSatuan"), Label)

                If Not _kodeBarang Is Nothing Then

                    ROP_AddNewRow_txtKodeBarang.Text = Trim(_kodeBarang.Text)
                    ROP_AddNewRow_txtNamaBarang.Text = Trim(_namaBarang.Text)
                    ROP_AddNewRow_txtQty.Text = Trim(_qty.Text)
                    ' The unit list must be rebuilt from the item code first. Otherwise
                    ' SelectListItem would have no entries to match the row's unit against.
                    loadSatuanItem()
                    CommonFunction.SelectListItem(AddNewRow_ddlSatuan, _satuan.Text)

                End If

            Case "__delete"
                Dim _kodeBarang As Label = CType(e.Item.FindControl("_lblKodeBarang"), Label)
                If Not _kodeBarang Is Nothing Then _delete(_kodeBarang.Text)
        End Select
    End Sub

    Private Sub gridTarifObat_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridTarifObat.ItemCreated
        With e
            Select Case .Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem

                    'Find delete image button and add client event
                    Dim imgDelete As ImageButton = e.Item.FindControl("__ibtnDelete")
                    ' This client confirmation runs before the postback, so the "__delete" command
                    ' in gridTarifObat_ItemCommand runs only when the script returns true.
                    If Not imgDelete Is Nothing Then imgDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")

            End Select
        End With
    End Sub

#End Region

#Region "Prosedure and Function "


    ''' <summary>
    ''' A code made only of spaces counts as absent: Trim("  ") gives "", so Len is 0 and the
    ''' function returns False.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        _kodePelayanan = Request.QueryString("p")
        Return Len(Trim(_kodePelayanan)) > 0
    End Function

    ''' <summary>
    ''' Does the same reset as clearAddNewRow, then also rebinds the main grid. The quantity resets
    ''' to "0", while _openInventory uses "0.00".
    ''' </summary>
    Private Sub prepareScreen()
        Me.ROP_AddNewRow_txtKodeBarang.Text = String.Empty
        Me.ROP_AddNewRow_txtNamaBarang.Text = String.Empty
        Me.ROP_AddNewRow_txtQty.Text = "0"
        Me.AddNewRow_ddlSatuan.Items.Clear()
        updateViewGridTarifObat()
    End Sub

    Private Sub clearAddNewRow()
        Me.ROP_AddNewRow_txtKodeBarang.Text = String.Empty
        Me.ROP_AddNewRow_txtNamaBarang.Text = String.Empty
        Me.ROP_AddNewRow_txtQty.Text = "0"
        Me.AddNewRow_ddlSatuan.Items.Clear()
    End Sub

    ''' <summary>
    ''' The unit dropdown is filled only when the typed code exists as a current inventory record.
    ''' For an unknown code it is left empty.
    ''' </summary>
    Private Sub loadSatuanItem()

        Dim _inventoryItem As New BussinessRules.InventoryItem

        Me.AddNewRow_ddlSatuan.Items.Clear()

        With _inventoryItem
            .KdBarang = Me.ROP_AddNewRow_txtKodeBarang.Text
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                CommonFunction.SetDropDownLisToSatuan(Me.AddNewRow_ddlSatuan, Trim(Me.ROP_AddNewRow_txtKodeBarang.Text), False)
            End If
        End With

        _inventoryItem.Dispose()
        _inventoryItem = Nothing

    End Sub

    ''' <summary>
    ''' If the code is not found, both labels are blanked, but the grid is still bound for that
    ''' code.
    ''' </summary>
    Private Sub _Open()
        If Len(Trim(_kodePelayanan)) = 0 Then
            Exit Sub
        End If

        Dim _TarifPelayanan As New Tarif_Pelayanan
        Dim _dbKodeTindakan As New SqlTypes.SqlString(Trim(_kodePelayanan))
        With _TarifPelayanan
            .Kdlayan = _dbKodeTindakan

            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                Me.lblKodeLayan.Text = UCase(_kodePelayanan)
                Me.lblNamaPelayanan.Text = UCase(Trim(.Nmlayan.Value))

            Else

                Me.lblKodeLayan.Text = String.Empty
                Me.lblNamaPelayanan.Text = String.Empty
            End If

            .Dispose()

        End With

        _TarifPelayanan = Nothing

        Me.updateViewGridTarifObat()

    End Sub

    ''' <summary>
    ''' Runs two lookups in order. The inventory record supplies the name and default unit
    ''' (Satuankc). Then an existing link row, if any, replaces the "0.00" default with its saved
    ''' quantity; for example, 1234.5 is shown as "1,234.50".
    ''' </summary>
    Private Sub _openInventory()

        Dim _inventoryItem As New BussinessRules.InventoryItem
        Dim _tarif_Obat As New Tarif_Obat
        With _inventoryItem
            .KdBarang = Trim(Me.ROP_AddNewRow_txtKodeBarang.Text)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.ROP_AddNewRow_txtNamaBarang.Text = Trim(.Nmdesc1.Value)
                Me.ROP_AddNewRow_txtQty.Text = "0.00"
                loadSatuanItem()
                CommonFunction.SelectListItem(Me.AddNewRow_ddlSatuan, Trim(.Satuankc.Value))
            Else
                Me.ROP_AddNewRow_txtNamaBarang.Text = String.Empty
                Me.ROP_AddNewRow_txtQty.Text = "0.00"
                Me.AddNewRow_ddlSatuan.Items.Clear()
            End If
            .Dispose()

        End With

        _inventoryItem = Nothing

        With _tarif_Obat
            .KdLayan = _kodePelayanan
            .KdItem = Trim(Me.ROP_AddNewRow_txtKodeBarang.Text)

            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.ROP_AddNewRow_txtQty.Text = Format(.Qty.Value, "#,##0.00")

            Else
                Me.ROP_AddNewRow_txtQty.Text = "0.00"
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Checks first whether the (service, item) pair exists, which decides between Insert and
    ''' Update. The same keys are assigned again before the write.
    ''' </summary>
    Private Sub _update()

        Dim _Tarif_Obat As New Tarif_Obat
        Dim _dbkdLayan As New SqlTypes.SqlString(_kodePelayanan)
        Dim _dbKdItem As New SqlTypes.SqlString(Trim(Me.ROP_AddNewRow_txtKodeBarang.Text))

        Dim _isNewData As Boolean = True
        Dim _qty As Double

        With _Tarif_Obat

            .KdLayan = _dbkdLayan
            .KdItem = _dbKdItem

            _isNewData = .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0
        End With

        ' A non-numeric quantity is stored as 0. A value formatted by _openInventory, such as
        ' "1,234.50", passes IsNumeric and CDec when the current culture uses those separators.
        If IsNumeric(Me.ROP_AddNewRow_txtQty.Text) Then
            _qty = CDec(Me.ROP_AddNewRow_txtQty.Text)
        Else
            _qty = 0
        End If

        With _Tarif_Obat
            .KdLayan = _dbkdLayan
            .KdItem = _dbKdItem
            .Qty = New SqlTypes.SqlDouble(_qty)
            .satuan = New SqlTypes.SqlString(Trim(Me.AddNewRow_ddlSatuan.SelectedItem.Value.Trim))

            If _isNewData Then
                .Insert()
            Else
                .Update()

            End If

            .Dispose()
        End With

        _Tarif_Obat = Nothing

        ' Clears the grid selection. prepareScreen then empties the inputs and rebinds the grid
        ' with the saved change.
        Me.gridTarifObat.SelectedIndex = -1
        Me.prepareScreen()

    End Sub

    ''' <summary>
    ''' Binds the main grid to every item linked to the current service code. It is called after
    ''' each save, update and delete, and when the page opens.
    ''' </summary>
    Private Sub updateViewGridTarifObat()
        Dim _dataTable As DataTable
        Dim _tarif_Obat As New Tarif_Obat
        With _tarif_Obat
            .KdLayan = _kodePelayanan
            _dataTable = .SelectByKdlayan
            .Dispose()
        End With
        _tarif_Obat = Nothing
        Me.gridTarifObat.DataSource = _dataTable.DefaultView
        Me.gridTarifObat.DataBind()
    End Sub

    ''' <summary>
    ''' When Delete succeeds, prepareScreen already rebinds the grid. The rebind at the end runs in
    ''' every case, so the grid is refreshed even when Delete returns False.
    ''' </summary>
    Private Sub _delete(ByVal kdBarang As String)

        Dim _Tarif_Obat As New Tarif_Obat
        With _Tarif_Obat
            .KdLayan = New SqlTypes.SqlString(_kodePelayanan)
            .KdItem = New SqlTypes.SqlString(Trim(kdBarang))
            If .Delete Then
                Me.prepareScreen()
            End If
            .Dispose()
        End With

        _Tarif_Obat = Nothing

        Me.gridTarifObat.SelectedIndex = -1
        Me.updateViewGridTarifObat()

    End Sub

    ''' <summary>
    ''' Fills the checklist with inventory rows from SelectForTarifObat, using the chosen search key
    ''' and the current service code.
    ''' </summary>
    Private Sub UpdateViewgridCheckTarifObat(ByVal kdbarang As String)
        Dim _dataTable As DataTable
        Dim _InventoryItem As New BussinessRules.InventoryItem

        With _InventoryItem

            .KdBarang = New SqlTypes.SqlString(Trim(kdbarang))
            _dataTable = .SelectForTarifObat(_kodePelayanan)
            .Dispose()
        End With

        Me.gridCheckTarifObat.DataSource = _dataTable.DefaultView
        Me.gridCheckTarifObat.DataBind()
    End Sub

    ''' <summary>
    ''' The schema must match the columns saveTarifObat fills. Writing to "satuan" still reaches the
    ''' "Satuan" column, because DataTable column lookup falls back to a case-insensitive match.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)

        tbl = New DataTable
        With tbl
            .Columns.Add("kdLayan", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qty", Type.GetType("System.Double"))
            .Columns.Add("Satuan", Type.GetType("System.String"))

        End With
    End Sub

    ''' <summary>
    ''' Builds one temporary row for each ticked checklist item, then passes the whole table to
    ''' InsertCheckTarifObat in a single call.
    ''' </summary>
    Private Sub saveTarifObat()

        Dim _tbl As DataTable
        Dim _itemGrid As DataGridItem

        Dim _jumlahChecked As Integer = 0
        Dim _scriptManNotChecked As New StringBuilder

        Me.createTmpTable(_tbl)

        Dim _checkItem As CheckBox
        Dim _kdBarang, _namaBarang, _satuan As Label
        Dim _Qty As TextBox

        Dim r As DataRow

        For Each _itemGrid In Me.gridCheckTarifObat.Items

            _checkItem = CType(_itemGrid.FindControl("_chkPesan"), CheckBox)
            _kdBarang = CType(_itemGrid.FindControl("_lblKodeBarang"), Label)
            _namaBarang = CType(_itemGrid.FindControl("_lblNamaBarang"), Label)
            _Qty = CType(_itemGrid.FindControl("_txtQty"), TextBox)
            _satuan = CType(_itemGrid.FindControl("_lblSatuan"), Label)

            If _checkItem.Checked Then

                _jumlahChecked = _jumlahChecked + 1
                r = _tbl.NewRow

                r.Item("kdLayan") = Trim(_kodePelayanan)
                r.Item("kdbarang") = Trim(_kdBarang.Text)
                r.Item("qty") = CDbl(Trim(_Qty.Text))
                r.Item("satuan") = Trim(_satuan.Text)
                _tbl.Rows.Add(r)

            End If

        Next

        ' Throwing here stops btnSave_Click before the grid refresh and panel changes run. The
        ' message tells the user that no item was chosen.
        If _jumlahChecked = 0 Then
            Dim _errMessage As String = "Anda belum memilih item !"
            Throw New Exception(_errMessage)
        End If


        Dim _tarif_Obat As New Tarif_Obat

        With _tarif_Obat
            .InsertCheckTarifObat(_tbl)
            .Dispose()
        End With

        _tarif_Obat = Nothing


    End Sub

#End Region

#Region " ListSearch "

    ''' <summary>
    ''' Has no Handles clause, so it runs only when the data list's item command is attached to it.
    ''' The entry's CommandName carries the search key used to fill the checklist.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs)

        CommonFunction.ShowPanel(Me.pnlHeader, False)
        CommonFunction.ShowPanel(Me.panelROPAddNewRow, False)
        CommonFunction.ShowPanel(Me.pnlCheckList, True)
        Me.UpdateViewgridCheckTarifObat(e.CommandName)

    End Sub

    ''' <summary>
    ''' Called only from the first-load branch of Page_Load, so the search list is bound once per
    ''' visit.
    ''' </summary>
    Private Sub _GetSearchList()

        Dim _dataTable As DataTable
        Dim _inventoryItem As New BussinessRules.InventoryItem

        With _inventoryItem
            _dataTable = .SelectForSearchList()
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
        Me.listSearch.DataSource = _dataTable
        Me.listSearch.DataBind()

    End Sub
#End Region

End Class
End Namespace
