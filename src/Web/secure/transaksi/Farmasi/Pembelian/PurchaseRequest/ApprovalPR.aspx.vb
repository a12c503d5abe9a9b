' Lists purchase request lines awaiting approval for a chosen warehouse and lets the user mark
' each line as approved or closed, then sends all marked lines to permintaanDT in one update. The
' first load checks module rights, trims the toolbar, fills the warehouse list and binds the grid.
' Every reload goes through UpdateViewgridPermintaanPembelian, which also keeps the bound DataView
' in Session("DictatedDV"). Sorting re-sorts that stored view instead of querying again, and keeps
' the current column and direction in Session("SortExp") and Session("SortDir").
#Region " Imports "
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlTypes
#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest

    Public Class ApprovalPR
        Inherits PageBase

#Region " Constants "
        ''' <summary>
        ''' Used for both the access check in Page_Load and the toolbar's MenuID.
        ''' </summary>
        Private MODULE_ID As String = "82103"
#End Region
#Region " Generated Component Designer "
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()


        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub


#End Region

#Region " Page Event Handlers "

#Region " Page_Load "

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' When the user lacks rights to this module, the page stops with an exception instead
            ' of rendering, on postbacks too.
            If Not Me(MODULE_ID) Then
                Throw New Exception( _
                    "ACCESS DENIED<br/>" & _
                    "You might not have permission to view this directory or page.<br/>" & _
                    "If you believe you should be able to view this directory or page, " & _
                    "please contact your System Administrator.")
            End If

            ' Postbacks skip the setup below, so the dropdown, grid and panels keep their posted
            ' state, and only the event handlers rebind.
            If IsPostBack Then
                Return
            End If

            CSSToolbar.UserGroupID = LoggedOnUserGroupID
            ' MenuID has to be set before the toolbar setup, which relies on this module.
            CSSToolbar.MenuID = MODULE_ID.Trim
            ' Of the toolbar buttons left visible, mdlToolbar_commandBarClick reacts only to
            ' tidNew.
            setToolbarVisibleButton()


            SetDropDownLisToGudang(ddlGudang, True)
            lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
            ShowPanel(pnlGrid, True)

            ShowPanel(pnlMessage, False)
            ' The click runs the client function konfirmasi first, and a false return cancels the
            ' postback, so btnApprovalPR_Click never runs.
            btnApprovalPR.Attributes.Add("onclick", "return konfirmasi()")

            UpdateViewgridPermintaanPembelian()
            Me.DataBind()
        End Sub
#End Region

        Private Sub setToolbarVisibleButton()
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidPrevious) = False
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidNext) = False
            End With
        End Sub
#Region " Toolbar Event Handlers "
        ''' <summary>
        ''' tidNew reloads the grid and hides the message panel. Other buttons fall through the
        ''' Select and do nothing.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            '' Get the button that was clicked.
            Select Case e
                Case CSSToolbarItem.tidNew
                    ShowPanel(pnlGrid, True)
                    ShowPanel(pnlMessage, False)
                    UpdateViewgridPermintaanPembelian()
                    Me.DataBind()

            End Select
        End Sub
#End Region

#Region " Control Event Handlers"

        ''' <summary>
        ''' The new grid data replaces the stored DataView with an unsorted one. SortExp and SortDir
        ''' stay in session, so the next click on the same column toggles from the stored direction.
        ''' </summary>
        Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
            UpdateViewgridPermintaanPembelian()
        End Sub

        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click

            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMessage, False)
            CSSToolbar.Visible = True
            gridPermintaanPembelian.Visible = True
            UpdateViewgridPermintaanPembelian()

            Me.DataBind()
        End Sub

        ''' <summary>
        ''' Collects every grid row whose close or approve box is ticked and sends them in one call.
        ''' Nothing reaches the database until the loop ends, so any exception inside the loop
        ''' cancels the whole action.
        ''' </summary>
        Private Sub btnApprovalPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApprovalPR.Click

            Dim i As Integer = 0

            Dim _builder As New StringBuilder
            Dim tmpTable As DataTable = createTmpTable()

            For Each Row As DataGridItem In gridPermintaanPembelian.Items

                Dim ChkTutup As CheckBox = CType(Row.FindControl("_chkTutup"), CheckBox)
                Dim ChkApproval As CheckBox = CType(Row.FindControl("_chkApp"), CheckBox)
                Dim _lblNoMinta As Label = CType(Row.FindControl("_lblNoMinta"), Label)
                Dim _lblcounter As Label = CType(Row.FindControl("_lblCounter"), Label)
                Dim _txtQtyMinta As TextBox = CType(Row.FindControl("txtQtyMinta"), TextBox)
                Dim _txtSupplierID As TextBox = CType(Row.FindControl("TxtSupplier"), TextBox)
                ' If both boxes are ticked, the close box wins: deactivate becomes True and
                ' approval becomes False.
                If ChkTutup.Checked Or ChkApproval.Checked Then
                    Dim tmpRow As DataRow = tmpTable.NewRow

                    i = i + 1
                    tmpRow.Item("nominta") = Trim(_lblNoMinta.Text)
                    tmpRow.Item("counter") = Trim(_lblcounter.Text)
                    If ChkTutup.Checked Then
                        tmpRow.Item("deactivate") = True
                        tmpRow.Item("approval") = False
                    Else
                        tmpRow.Item("deactivate") = False
                        tmpRow.Item("approval") = True
                    End If
                    tmpRow.Item("kdsupplier") = GetSupplierID(Trim(_txtSupplierID.Text))
                    tmpRow.Item("qtyminta") = CDbl(_txtQtyMinta.Text)

                    tmpTable.Rows.Add(tmpRow)
                End If

                ' This check runs for every row, ticked or not, after the row has been added. A
                ' quantity of 0 on any line, or text that CDbl cannot convert, stops the whole
                ' approval.
                If CDbl(_txtQtyMinta.Text) <= 0 Then
                    Throw New Exception("Qty. minta harus lebih dari 0 !")
                End If

            Next

            ' No ticked rows means no update is sent.
            If tmpTable.Rows.Count = 0 Then
                Throw New Exception("Anda Belum memilih Item !")
            End If


            ' UsrUpdate is set before the update call so the change is recorded against the
            ' logged-on user.
            Dim _enti As New permintaanDT()

            With _enti
                .UsrUpdate = New SqlString(LoggedOnUserID)
                .UpdateStatusPermintaan_ApprovalDeactive(tmpTable)
                .Dispose()
            End With

            _enti = Nothing

            ' Reloads from the database so the grid shows the state after the update.
            UpdateViewgridPermintaanPembelian()

        End Sub

        ''' <summary>
        ''' Each row describes one selected request line. kdbarang is never filled by
        ''' btnApprovalPR_Click, so it stays DBNull.
        ''' </summary>
        Private Function createTmpTable() As DataTable
            Dim tmpTable As New DataTable
            With tmpTable
                .Columns.Add("nominta", Type.GetType("System.String")) ''kdperminta
                .Columns.Add("counter", Type.GetType("System.String")) ''counter
                .Columns.Add("kdbarang", Type.GetType("System.String")) ''kdbarang
                .Columns.Add("qtyminta", Type.GetType("System.Double")) ''qtyminta
                .Columns.Add("kdsupplier", Type.GetType("System.String")) ''kdsupplier   
                .Columns.Add("deactivate", Type.GetType("System.Boolean")) ''deactive of Tutup
                .Columns.Add("approval", Type.GetType("System.Boolean")) ''approval

            End With

            Return tmpTable

        End Function


        ''' <summary>
        ''' Splits on both '[' and ']' and takes the second piece. For example, "ABC [S01]" splits
        ''' into "ABC ", "S01" and "", giving "S01". Text without a bracket leaves only one element,
        ''' so index 1 throws IndexOutOfRangeException.
        ''' </summary>
        Private Function GetSupplierID(ByVal [string] As String) As String
            Dim _Item() As String
            With Trim([string])
                _Item = .Split("[]".ToCharArray)
            End With
            Return _Item(1)

        End Function

        ''' <summary>
        ''' Sets the client click behaviour of each supplier textbox. A tender item only shows an
        ''' alert. Otherwise, when kdsuppmtx is "1", a matrix lookup opens with the item code, and
        ''' in any other case the general supplier lookup opens.
        ''' </summary>
        Private Sub gridPermintaanPembelian_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaanPembelian.ItemCreated

            If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then

                Dim _chkApp As CheckBox = CType(e.Item.FindControl("_chkApp"), CheckBox)
                Dim _chkTutup As CheckBox = CType(e.Item.FindControl("_chkTutup"), CheckBox)
                Dim _txtSupplier As TextBox = CType(e.Item.FindControl("TxtSupplier"), TextBox)
                Dim dv As DataRowView = CType(e.Item.DataItem, DataRowView)

                ' DataItem is only present while the grid is being data-bound. When rows are
                ' rebuilt from view state on a postback, it is Nothing, so the attributes set in
                ' an earlier request are left unchanged.
                If dv Is Nothing Then
                    Return
                End If

                Dim liType As String = CType(dv.Row.Item("tender"), String).Trim
                Dim liKdPrd As String = CType(dv.Row.Item("kdbarang"), String).Trim

                ' Single and double quotes become spaces before the comparison with the fldtender
                ' setting, so a tender value containing quotes matches only if the setting has
                ' spaces in the same places.
                Dim sqoute As String = "'"
                liType = Replace(liType, sqoute, " ")
                liType = Replace(liType, Chr(34), " ") ' ( Chr(34) = quotations)

                If liType = DRAVANIX.Common.Methods.GetSettingParameter _
                    ("fldtender", DRAVANIX.Common.HisConfiguration.AppId) Then
                    _txtSupplier.Attributes.Add("OnClick", "javascript:alert('Barang ini merupakan barang tender');")
                ElseIf DRAVANIX.Common.Methods.GetSettingParameter("kdsuppmtx", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                    ' liKdPrd is inserted inside a single-quoted JavaScript literal without
                    ' changing its quotes.
                    _txtSupplier.Attributes.Add("OnClick", "javascript:_sdSupplierMatriksItem(this, '" + liKdPrd + "')")
                Else
                    _txtSupplier.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
                End If

            End If

        End Sub
        Private Sub UpdateViewgridPermintaanPembelian()

            Dim ropo As Double = 0
            Dim emb As Double = 0

            Dim strKdgdg As String

            Dim enti As New permintaanDT()
            Dim dtb As DataTable
            ' When the selected warehouse value is empty, "%" is passed as the warehouse code
            ' instead.
            strKdgdg = CType(IIf(ddlGudang.SelectedItem.Value.Trim() <> String.Empty, ddlGudang.SelectedItem.Value, "%"), String)

            With enti
                .KdGudang = New SqlString(strKdgdg.Trim)
                dtb = .SelectByKdGudang_ForApproval()
            End With


            ''Create the DataView so we can sort it on the client.
            gridPermintaanPembelian.DataSource = dtb.DefaultView
            gridPermintaanPembelian.DataBind()

            ' Kept so that BindDataGrid can sort without another query. It is replaced on every
            ' reload, which drops any earlier sort.
            Session("DictatedDV") = dtb.DefaultView

        End Sub
        ''' <summary>
        ''' Clicking a new column starts ascending, and clicking the same column again flips the
        ''' direction. For example, clicking nominta gives "nominta asc", clicking nominta again
        ''' gives "nominta desc", and then clicking counter gives "counter asc".
        ''' </summary>
        Private Sub gridPermintaanPembelian_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaanPembelian.SortCommand

            Dim SortExp, SortDir As String
            SortExp = CStr(Session("SortExp"))
            SortDir = CStr(Session("SortDir"))

            If SortExp <> e.SortExpression Then
                SortExp = e.SortExpression
                SortDir = "asc"
            Else
                If SortDir = "asc" Then
                    SortDir = "desc"
                Else
                    SortDir = "asc"
                End If
            End If

            Session("SortExp") = SortExp
            Session("SortDir") = SortDir

            BindDataGrid(SortExp + " " + SortDir)

        End Sub

        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView

            ' Relies on UpdateViewgridPermintaanPembelian having stored the view earlier in this
            ' session. Without it, dv is Nothing and setting Sort throws.
            dv = CType(Session("DictatedDV"), DataView)

            ' An empty expression keeps the view's current sort. Otherwise, the sort is written
            ' back to the stored view so later binds from the session keep the same order.
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If

            gridPermintaanPembelian.DataSource = dv
            gridPermintaanPembelian.DataBind()

        End Sub

#End Region

#End Region

    End Class
End Namespace
