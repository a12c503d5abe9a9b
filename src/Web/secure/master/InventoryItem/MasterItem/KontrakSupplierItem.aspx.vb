' Lists and edits the KontrakPembelian records of one inventory item, whose code comes from the
' first query-string value. On first load, the item code is checked against inventoryItem, the
' entry panel is reset and the grid is bound to the item's contracts. lblID is the shared state:
' it is empty while adding and holds a contract ID while editing. Grid commands set lblID and show
' the entry panel, and Save inserts or updates according to lblID, then clears the panel and
' rebinds the grid.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.SystemFrameWork

Namespace Web.secure.master.InventoryItem.MasterItem
Partial Public Class KontrakSupplierItem
    Inherits PageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            lbtnSupplier.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & txtKodeSupplier.ClientID & "');")
            txtKodeSupplier.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsuppliersome,document.getElementById('" & txtKodeSupplier.ClientID & "').value,'" & txtKodeSupplier.ClientID & "','Kode');")

            Dim KodeBarang As String
            ' The value is read by position, not by key. _OpenItem must run after the label is set
            ' because it reads the label, and before _UpdateGridView because it may blank the
            ' label.
            KodeBarang = Page.Request.QueryString(0)
            lblKodeBarang.Text = KodeBarang
            _OpenItem()
            _PrepareEntryScreen()

            _UpdateGridView()
        End If
    End Sub

#Region "Private Method"
    Private Sub _PrepareEntryScreen()
        ' Emptying lblID makes the next Save an insert rather than an update.
        lblID.Text = String.Empty
        calTglAkhir.selectedDate = DateTime.Now
        calTglMulai.selectedDate = DateTime.Now
        txtKodeSupplier.Text = String.Empty
        txtNamaSupplier.Text = String.Empty
        txtNilaiKontrak.Text = "0.00"
        txtDiskonTunai.Text = "0.00"
    End Sub

    Private Sub _UpdateGridView()
        ' An empty code means the item was not found, so the grid keeps its previous binding.
        If Len(lblKodeBarang.Text) = 0 Then
            Exit Sub
        End If

        Dim myKontrakPembelian As New KontrakPembelian
        With myKontrakPembelian
            .KdBarang = lblKodeBarang.Text
            Dim myDataTable As DataTable = .SelectAllByKodeBarang
            gridKontrakPembelian.DataSource = myDataTable
            gridKontrakPembelian.DataBind()
        End With
    End Sub

    Private Sub _OpenItem()
        If Len(lblKodeBarang.Text) = 0 Then
            Exit Sub
        End If

        Dim myInventory As New BussinessRules.inventoryItem
        With myInventory
            .KdBarang = lblKodeBarang.Text
            ' A match replaces the label with the stored code. A miss blanks both labels, so the
            ' grid binding is skipped and a later save stores an empty KdBarang.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblKodeBarang.Text = .KdBarang
                lblNamaBarang.Text = UCase(.Nmdesc1.Value.Trim())
            Else
                lblKodeBarang.Text = String.Empty
                lblNamaBarang.Text = String.Empty
            End If
            .Dispose()
        End With
    End Sub

    Private Sub _OpenSupplier()
        If Len(txtKodeSupplier.Text) = 0 Then
            Exit Sub
        End If

        Dim mySupplier As New supplier
        With mySupplier
            .KdSupplier = txtKodeSupplier.Text
            ' An unknown supplier code is wiped together with the name, so the user cannot keep a
            ' code that has no supplier.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtKodeSupplier.Text = .KdSupplier
                txtNamaSupplier.Text = UCase(.NamaSupplier.Value)
            Else
                txtKodeSupplier.Text = String.Empty
                txtNamaSupplier.Text = String.Empty
            End If
        End With
    End Sub

    Private Sub _OpenKontrakPembelian()
        If Len(lblID.Text) = 0 Then
            Exit Sub
        End If
        Dim myKontrakPembelian As New KontrakPembelian
        With myKontrakPembelian
            ' lblID is filled only from the grid's integer DataKeys, so the text parses back to
            ' the same ID.
            .ID = Convert.ToInt32(lblID.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                calTglMulai.selectedDate = .TglMulai
                calTglAkhir.selectedDate = .TglAkhir
                txtKodeSupplier.Text = .KdSupplier
                ' The values are shown with group separators, for example 1250 appears as
                ' "1,250.00". btnSave_Click parses that text back with Convert.ToDecimal.
                txtNilaiKontrak.Text = .NilaiKontrak.ToString("#,##0.00")
                txtDiskonTunai.Text = .DiskonTunai.ToString("#,##0.00")
                ' The handler is called directly to look up the supplier name for the code just
                ' loaded.
                txtKodeSupplier_TextChanged(Nothing, Nothing)
            Else
                ' If the record no longer exists, the panel is reset and lblID is cleared, so Save
                ' falls back to an insert.
                _PrepareEntryScreen()
            End If
        End With
    End Sub

    Private Sub _DeleteKontrakPembelian()
        If Len(lblID.Text) = 0 Then
            Exit Sub
        End If

        Dim myKontrakPembelian As New KontrakPembelian
        With myKontrakPembelian
            .ID = Convert.ToInt32(lblID.Text)
            .Delete()
        End With
    End Sub
#End Region

#Region "Datagrid Handler"
    Private Sub txtKodeSupplier_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeSupplier.TextChanged
        _OpenSupplier()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only the panel is hidden and lblID is not cleared. _AddNewRow resets it before the panel
        ' is shown again.
        CommonFunction.ShowPanel(panelPemesananAddNewRow, False)
    End Sub

    Private Sub gridKontrakPembelian_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridKontrakPembelian.ItemCommand
        Dim CommandName As String = e.CommandName
        Select Case CommandName
            Case "_AddNewRow"
                ' The reset clears lblID, so the later Save inserts a new contract.
                Call _PrepareEntryScreen()

                CommonFunction.ShowPanel(panelPemesananAddNewRow, True)

            Case "__delete"
                ' lblID carries the row's contract ID to the delete, then gets back the contract of
                ' the entry panel (empty while adding), so a save after the delete still goes to it.
                Dim panelID As String = lblID.Text
                lblID.Text = CType(gridKontrakPembelian.DataKeys(e.Item.ItemIndex), Integer).ToString()

                _DeleteKontrakPembelian()
                lblID.Text = panelID
                _UpdateGridView()

            Case "__edit"
                ' The row's contract ID stays in lblID, and the next Save updates that contract.
                lblID.Text = CType(gridKontrakPembelian.DataKeys(e.Item.ItemIndex), Integer).ToString()
                _OpenKontrakPembelian()

                CommonFunction.ShowPanel(panelPemesananAddNewRow, True)

        End Select
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Page.Validate()
        If Not Page.IsValid Then
            Exit Sub
        End If
        ' The decision between insert and update rests only on whether lblID is empty.
        Dim IsAdd As Boolean = (Len(lblID.Text) = 0)
        Dim myKontrakPembelian As New KontrakPembelian
        With myKontrakPembelian
            .TglMulai = calTglMulai.selectedDate
            .TglAkhir = calTglAkhir.selectedDate
            .KdBarang = lblKodeBarang.Text
            .KdSupplier = txtKodeSupplier.Text
            ' The decimal text may contain the group separators written by _OpenKontrakPembelian.
            .NilaiKontrak = Convert.ToDecimal(txtNilaiKontrak.Text)
            .DiskonTunai = Convert.ToDecimal(txtDiskonTunai.Text)

            If IsAdd Then
                .Insert()
            Else
                .ID = Convert.ToInt32(lblID.Text)
                .Update()
            End If
        End With

        ' After the save, lblID is empty again and the grid is rebound, so the new or changed row
        ' appears in it.
        _PrepareEntryScreen()
        _UpdateGridView()
    End Sub

#End Region

End Class
End Namespace
