#Region " Imports "
#Region " DRAVANIX Imports "
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ProcessNull
Imports DRAVANIX.Common.TextFileWriter
#End Region
#Region " General Imports "
Imports System.Text
Imports System.Data.SqlTypes
#End Region
#End Region

Namespace Web.secure.master.InventoryItem.MasterItem
Partial Class konvsat
    Inherits PageBase

#Region " Private Declarations "
    ''' <summary>
    ''' Item code taken from query string parameter "i". It is not kept in view state, so Page_Load
    ''' reads it again on every request, postbacks included, before any event handler uses it for a
    ''' lookup, save or delete.
    ''' </summary>
    Dim _kodeBrg As String
#End Region


#Region " BEGIN MODIFIABLE VARIABLES AREA "


    ''' <summary>
    ''' Sets the toolbar's menu ID and is the key for every AllowEdit permission check on this page.
    ''' </summary>
    Private MODULE_ID As String = "81011"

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

#Region " Handles "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The query string is read before the postback check so that _kodeBrg is filled when
        ' postback event handlers such as btnAddNewRow_Click and _delete run after Page_Load.
        Dim hasItemCode As Boolean = ReadQueryString()
        If IsPostBack Then Return

        CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim

        ' The edit panel starts hidden on first load. Grid Select or toolbar New shows it, and
        ' btnDone hides it again.
        CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, False)

        ' With an item code, _Open fills the header labels and the grid. Without one,
        ' prepareScreen resets the fields and binds the grid for an empty code.
        If hasItemCode Then
            _Open()
        Else
            prepareScreen()
        End If
        Me.setToolbarVisibleButton()
        ' The lookup dialog gets the text box's client ID so it can write the chosen unit code
        ' back into that box.
        lbtnKodeSatuan.Attributes.Add("OnClick", "ShowDialogSatuan('" & AddNewRow_txtKodeSatuan.ClientID & "');")
        AddNewRow_txtKodeSatuan.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsatuan,document.getElementById('" & AddNewRow_txtKodeSatuan.ClientID & "').value,'" & AddNewRow_txtKodeSatuan.ClientID & "','Kode');")
        Me.DataBind()
    End Sub

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, False)
        Me.setToolbarVisibleButton()
    End Sub

    ''' <summary>
    ''' When the unit code changes, the stored name, factor and production code are reloaded first.
    ''' The active checkbox is then locked or unlocked for that unit.
    ''' </summary>
    Private Sub txtSatuan_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtKodeSatuan.TextChanged
        _openSatuan()
        _validasi_checkbox_active()
    End Sub

    Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddNewRow.Click
        ' Nothing happens for a blank unit code. Otherwise the checks run in order: no stock, no
        ' other unit with the same factor, unit is the item's small or large unit, and the
        ' small-unit row exists.
        If Len(AddNewRow_txtKodeSatuan.Text.Trim) > 0 Then
            If _IsItemHasStock() Then
                CommonFunction.MsgBox(Me, "Maaf, Item [" & _kodeBrg.Trim & "] - " & Me.lblNamaBarang.Text.Trim & " masih memiliki Saldo. Tidak boleh ubah / tambah Faktor satuan.")
                Return
            End If

            If _IsSatuanExists() Then
                Dim faktor As String
                ' The message shows the typed factor as entered, or "0" when it is not numeric,
                ' matching how _IsSatuanExists reads it.
                If IsNumeric(AddNewRow_txtFaktor.Text) Then
                    faktor = AddNewRow_txtFaktor.Text
                Else
                    faktor = "0"
                End If
                CommonFunction.MsgBox(Me, "Maaf, Item [" & _kodeBrg.Trim & "] - " & Me.lblNamaBarang.Text.Trim & " sudah memiliki Satuan dengan Faktor: " & faktor.Trim & ". Tidak boleh ada dua Satuan dengan besaran Faktor yang sama.")
                Return
            End If


            ' Only the item's own small unit (Satuankc) or large unit (Satuanbs) can get a
            ' conversion row here.
            Dim _bSuccess As Boolean = _IsSatuanExistsInMasterItem()
            If Not _bSuccess Then
                CommonFunction.MsgBox(Me, "Maaf, Satuan " & AddNewRow_txtKodeSatuan.Text.Trim & " bukan merupakan Satuan Kecil maupun Satuan Besar untuk Item [" & _kodeBrg.Trim & "] - " & lblNamaBarang.Text.Trim & ".")
                Return
            End If
            Dim myFaktor As New faktor
            Dim MyInvItem As New BussinessRules.inventoryItem

            MyInvItem.KdBarang = _kodeBrg
            MyInvItem.SelectOne(DRAVANIXRecStatus.CurrentRecord)
            myFaktor.KdBarang = _kodeBrg
            myFaktor.Satuanalt = MyInvItem.Satuankc

            ' The small unit's row must be saved before any other unit. For example, with small
            ' PCS and large BOX and no PCS row yet, saving BOX shows the "not yet" message, while
            ' saving PCS goes to _update. After that, BOX is accepted.
            If myFaktor.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _update()
            Else
                If MyInvItem.Satuankc.Value = AddNewRow_txtKodeSatuan.Text.Trim Then
                    _update()
                Else
                    CommonFunction.MsgBox(Me, "Maaf, Konversi Satuan Kecil Anda Belum Ada.")
                End If
            End If

            myFaktor.Dispose()
            myFaktor = Nothing
            MyInvItem.Dispose()
            MyInvItem = Nothing
        End If
    End Sub

    Private Sub grid_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridKonvSat.ItemCommand
        ' Command names are lower-cased first, so "Select" and "select" both match. The delete
        ' command must be spelled "__delete".
        Select Case e.CommandName.ToLower
            Case "select"
                CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, True)
                Dim lblKodeSatuanAlt As Label = CType(e.Item.FindControl("_lblSatuanAlt"), Label)
                If lblKodeSatuanAlt IsNot Nothing Then
                    AddNewRow_txtKodeSatuan.Text = Trim(lblKodeSatuanAlt.Text)
                    _openSatuan()
                    ' Selecting a row loads its unit into the panel, and _openSatuan fills the
                    ' name, factor, production code and active flag.
                    Me.CSSToolbar.EnableButton(CSSToolbarItem.tidDelete) = True
                End If
                CommonFunction.Focus(Me, AddNewRow_txtKodeSatuan.ClientID)
            Case "__delete"
                Dim lblKodeSatuanAlt As Label = CType(e.Item.FindControl("_lblSatuanAlt"), Label)
                ' Grid deletes need a row label and AllowEdit. _delete still blocks the delete
                ' while the item has stock.
                If Not lblKodeSatuanAlt Is Nothing AndAlso Me.AllowEdit(MODULE_ID) Then
                    _delete(lblKodeSatuanAlt.Text)
                End If
        End Select

    End Sub

    Private Sub grid_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridKonvSat.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim btnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                ' The confirm script's return value decides whether the click posts back, so
                ' cancelling the dialog stops the delete.
                If btnDelete IsNot Nothing Then _
                    btnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
        End Select
    End Sub
#End Region

#Region " Main Toolbar Button Handling "

    ''' <summary>
    ''' Only the Delete button's visibility depends on permission. The other listed buttons are
    ''' always hidden on this page.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowEdit(MODULE_ID)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidDelete
                ' Toolbar Delete removes the unit currently typed in the edit panel, not a grid
                ' selection.
                Me._delete(AddNewRow_txtKodeSatuan.Text)
            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(Me.panelKonvSatAddNewRow, True)
                Me.CSSToolbar.EnableButton(CSSToolbarItem.tidDelete) = True
                AddNewRow_txtFaktor.Text = String.Empty
                AddNewRow_txtKodeSatuan.Text = String.Empty
                ' The factor is cleared and then set to "0.00", the same default prepareScreen
                ' uses.
                AddNewRow_txtFaktor.Text = "0.00"
                CommonFunction.Focus(Me, AddNewRow_txtKodeSatuan.ClientID)
        End Select

    End Sub

#End Region

#Region " Screen Preparation / Post Initialization "
    Private Function ReadQueryString() As Boolean
        _kodeBrg = Request.QueryString("i")
        ' A missing parameter gives Nothing, and Len of Nothing is 0, so the result is False just
        ' as for an empty string.
        Return Len(_kodeBrg) > 0
    End Function

    ''' <summary>
    ''' Runs after each save and delete as well as on first load. It resets the fields to defaults,
    ''' checks Active again, and rebinds the grid.
    ''' </summary>
    Private Sub prepareScreen()
        AddNewRow_txtKodeSatuan.Text = String.Empty
        AddNewRow_txtNamaSatuan.Text = String.Empty
        AddNewRow_txtKdProduksi.Text = String.Empty
        AddNewRow_txtFaktor.Text = "0.00"
        chk_AddNewRow_isActive.Checked = True
        Me.UpdateViewGridKonvSat()
    End Sub

#End Region

#Region " TextChange, ValueChange "

    ''' <summary>
    ''' Base units must stay active. When the code equals the item's small or large unit, the
    ''' checkbox is forced on and disabled. For any other unit it is enabled and its state is left
    ''' alone. If the item is not found, the checkbox is left unchanged.
    ''' </summary>
    Private Sub _validasi_checkbox_active()
        Dim inventoryItem As New BussinessRules.inventoryItem
        inventoryItem.KdBarang = _kodeBrg
        If inventoryItem.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            If inventoryItem.Satuanbs.Value = Trim(AddNewRow_txtKodeSatuan.Text) Or inventoryItem.Satuankc.Value = Trim(AddNewRow_txtKodeSatuan.Text) Then
                chk_AddNewRow_isActive.Checked = True
                chk_AddNewRow_isActive.Enabled = False
            Else
                chk_AddNewRow_isActive.Enabled = True
            End If
        End If

        inventoryItem.Dispose()
        inventoryItem = Nothing
    End Sub

#End Region

#Region " Business Process "
    ''' <summary>
    ''' Reads QtySaldo for the item, with no rows counting as 0. Only a strictly positive balance
    ''' counts as stock, so a zero or negative balance lets changes through.
    ''' </summary>
    Private Function _IsItemHasStock() As Boolean
        Dim bSuccess As Boolean = False
        Dim myInvItem As BussinessRules.inventoryItem
        Dim DblQty As Double = 0
        myInvItem = New BussinessRules.inventoryItem
        With myInvItem
            .KdBarang = _kodeBrg.Trim
            If .SelectQtyByKdBarang.Rows.Count > 0 Then
                DblQty = .QtySaldo.Value
            Else
                DblQty = 0
            End If
        End With

        myInvItem.Dispose()
        myInvItem = Nothing

        If DblQty > 0 Then
            bSuccess = True
        Else
            bSuccess = False
        End If

        Return bSuccess

    End Function

    ''' <summary>
    ''' Counts the item's rows that already use the typed factor. If the unit being saved already
    ''' has a row with that same factor, it is not counted against itself. Example: PCS=1 and
    ''' BOX=12. Re-saving BOX with 12 gives 1-1=0, so no duplicate. Adding CTN with 12 gives 1, so
    ''' it is a duplicate.
    ''' </summary>
    Private Function _IsSatuanExists() As Boolean
        Dim bSuccess As Boolean = False
        Dim DblFaktor As Double
        If IsNumeric(AddNewRow_txtFaktor.Text) Then
            ' The text is parsed with CDec and stored as Double. Text that is not numeric becomes
            ' 0, so it is checked against factor 0.
            DblFaktor = CDec(AddNewRow_txtFaktor.Text)
        Else
            DblFaktor = 0
        End If

        Dim myFaktor As New faktor
        With myFaktor
            .KdBarang = _kodeBrg.Trim

            .Faktor = DblFaktor

            Dim rowCount As Integer = .SelectBykdBarangFaktor.Rows.Count
            .Satuanalt = Trim(AddNewRow_txtKodeSatuan.Text)
            ' AndAlso short-circuits, so SelectOne runs only when some row already shares the
            ' factor.
            If rowCount > 0 AndAlso .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 AndAlso .Faktor.Value = DblFaktor Then
                rowCount -= 1
            End If

            If rowCount > 0 Then
                bSuccess = True
            Else
                bSuccess = False
            End If

        End With

        myFaktor.Dispose()
        myFaktor = Nothing

        Return bSuccess
    End Function

    ''' <summary>
    ''' Compares the trimmed unit code with the item's trimmed small and large units. If the item is
    ''' missing, both are empty, and the caller's non-empty code never matches, so the result is
    ''' False.
    ''' </summary>
    Private Function _IsSatuanExistsInMasterItem() As Boolean
        Dim bSuccess As Boolean = False
        Dim myInvItem As New BussinessRules.inventoryItem
        Dim SatuanKecil As String
        Dim SatuanBesar As String
        With myInvItem
            .KdBarang = _kodeBrg.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                SatuanKecil = .Satuankc.Value.Trim
                SatuanBesar = .Satuanbs.Value.Trim
            Else
                SatuanKecil = String.Empty
                SatuanBesar = String.Empty
            End If
        End With
        myInvItem.Dispose()
        myInvItem = Nothing

        If AddNewRow_txtKodeSatuan.Text.Trim <> SatuanKecil.Trim And AddNewRow_txtKodeSatuan.Text.Trim <> SatuanBesar.Trim Then
            bSuccess = False
        Else
            bSuccess = True
        End If

        Return bSuccess
    End Function

    ''' <summary>
    ''' The query string value is HTML-encoded before it is shown. An unknown item appears in
    ''' parentheses with a blank name, and the grid is bound in both cases.
    ''' </summary>
    Private Sub _Open()
        If Len(_kodeBrg) = 0 Then Exit Sub

        Dim myInvItem As New BussinessRules.inventoryItem
        Dim MyKdBarang As New SqlString(_kodeBrg)
        With myInvItem
            .KdBarang = MyKdBarang
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                lblKodeBarang.Text = Server.HtmlEncode(_kodeBrg)
                lblNamaBarang.Text = UCase(.Nmdesc1.Value.Trim)

            Else
                lblKodeBarang.Text = "(" & Server.HtmlEncode(_kodeBrg) & ")"
                lblNamaBarang.Text = String.Empty
            End If
        End With

        myInvItem.Dispose()
        myInvItem = Nothing

        Me.UpdateViewGridKonvSat()

    End Sub

    ''' <summary>
    ''' The unit name comes from the stdfield rows for "SATUAN" whose kduser matches. Single quotes
    ''' are doubled so the DataTable.Select filter stays valid, and the first match wins.
    ''' </summary>
    Private Sub _openSatuan()
        Dim stdfield As New stdfield(HisConfiguration.ConnectionString)
        With stdfield
            .Kdfield = "SATUAN"
            Dim dt As Data.DataTable = .SelectByKdField
            Dim drArr() As Data.DataRow = dt.Select("kduser='" & Trim(AddNewRow_txtKodeSatuan.Text).Replace("'", "''") & "'")
            If drArr.Length > 0 Then
                AddNewRow_txtNamaSatuan.Text = ProcessNull.GetString(drArr(0)("nmkduser"))

            Else
                AddNewRow_txtNamaSatuan.Text = String.Empty
            End If
        End With


        ' utk kode alt
        Dim faktor As New faktor
        ' Loads the stored conversion row for this item and unit. For example, a factor of 1234.5
        ' is shown as "1,234.50".
        With faktor
            .KdBarang = _kodeBrg
            .Satuanalt = Trim(AddNewRow_txtKodeSatuan.Text)

            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                AddNewRow_txtKdProduksi.Text = .KdProduksi.Value.Trim
                chk_AddNewRow_isActive.Checked = .isActive.Value
            Else
                AddNewRow_txtFaktor.Text = "0.00"
                AddNewRow_txtKdProduksi.Text = String.Empty
            End If


        End With
        faktor.Dispose()
        stdfield.Dispose()
        stdfield = Nothing
        faktor = Nothing
    End Sub

    ''' <summary>
    ''' Decides between insert and update by looking up the item and unit before the fields are
    ''' overwritten with the form values.
    ''' </summary>
    Private Sub _update()
        Dim myFaktor As New faktor
        Dim MyKdSatuan As New SqlString(Trim(AddNewRow_txtKodeSatuan.Text))

        Dim Dblfaktor As Double
        Dim flagInsert As Boolean = True
        With myFaktor
            .KdBarang = Trim(_kodeBrg)
            .Satuanalt = MyKdSatuan
            flagInsert = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0

            If IsNumeric(AddNewRow_txtFaktor.Text) Then
                Dblfaktor = CDec(AddNewRow_txtFaktor.Text)
            Else
                Dblfaktor = 0
            End If

            ' The item code is upper-cased for the write, while the existence lookup above used it
            ' only trimmed.
            .KdBarang = Trim(_kodeBrg.ToUpper)
            .Satuanalt = MyKdSatuan
            .Faktor = Dblfaktor
            .KdProduksi = AddNewRow_txtKdProduksi.Text.Trim

            .isActive = chk_AddNewRow_isActive.Checked

            If flagInsert Then
                .Insert()
            Else
                .Update()
            End If


        End With
        myFaktor.Dispose()
        myFaktor = Nothing

        ' Clears the grid selection and resets the form, which also rebinds the grid so the saved
        ' row appears.
        gridKonvSat.SelectedIndex = -1
        prepareScreen()
    End Sub

    ''' <summary>
    ''' Binds every conversion row stored for the current item.
    ''' </summary>
    Private Sub UpdateViewGridKonvSat()
        Dim ds As Data.DataTable
        Dim myFaktor As New faktor
        With myFaktor
            .KdBarang = _kodeBrg
            ds = .SelectBykdBarang()
        End With
        myFaktor.Dispose()
        myFaktor = Nothing
        gridKonvSat.DataSource = ds.DefaultView
        gridKonvSat.DataBind()
    End Sub

    ''' <summary>
    ''' Blocked while the item has stock, the same rule as adding. prepareScreen runs after the
    ''' delete attempt whether or not Delete reports success, so it runs twice on success.
    ''' </summary>
    Private Sub _delete(ByVal kdSatuan As String)
        If _IsItemHasStock() Then
            CommonFunction.MsgBox(Me, "Maaf, Item [" & _kodeBrg.Trim & "] - " & Me.lblNamaBarang.Text.Trim & " masih memiliki Saldo. Tidak boleh ubah / tambah Faktor satuan.")
            Return
        End If

        Dim myFaktor As New faktor
        Dim MyKdBarang As New SqlString(Trim(_kodeBrg))
        Dim MyKdSatuan As New SqlString(Trim(kdSatuan))
        With myFaktor
            .KdBarang = MyKdBarang
            .Satuanalt = MyKdSatuan
            If .Delete Then
                Me.prepareScreen()
            End If
            .Dispose()
        End With
        gridKonvSat.SelectedIndex = -1
        myFaktor = Nothing
        Me.prepareScreen()
    End Sub

#End Region

End Class
End Namespace
