Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace Web

    Partial Class salinpesanan
        Inherits PageBase

#Region " Web Form Designer Generated Code "

        '''<summary>
        '''required method for Designer support - do not modify
        '''the contents of this method with the code editor.
        '''</summary>
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()

        End Sub

#End Region

        ''' <summary>
        ''' Supplier code taken from query-string key "i". _Open returns at once while it is empty.
        ''' </summary>
        Private _kodeSupplier As String
        ''' <summary>
        ''' ReadQueryString sets this to False on every request. It is then handed to pesananHD as
        ''' Postingtrm before the supplier lookup.
        ''' </summary>
        Private _postingtrm As Boolean
        Private terima As String

        ''' <summary>
        ''' The supplier code is read on every request, postbacks included, because the grid
        ''' handlers call _Open and _Open needs it. Screen setup and binding happen only on the
        ''' first load.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim hasParamKodeSuplier As Boolean = ReadQueryString()

            If Not IsPostBack Then
                If hasParamKodeSuplier Then
                    Me._Open()
                Else
                    Me.prepareScreen()
                End If

                Me.DataBind()
            End If
        End Sub

        ''' <summary>
        ''' Each data row's delete button first runs the client-side dlgDeleteRecordInGrid. If that
        ''' returns false, the click is cancelled before any postback.
        ''' </summary>
        Private Sub grid_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinPesanan.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.AlternatingItem, ListItemType.Item
                    Dim ibtn As ImageButton

                    ibtn = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                    If Not ibtn Is Nothing Then ibtn.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
            End Select
        End Sub

#Region "Grid Event Procedure"
        ''' <summary>
        ''' The edit, cancel and page handlers only change grid state. Each then calls _Open to
        ''' query the orders again and rebind, so the grid shows the new state.
        ''' </summary>
        Public Sub gridSalinPesanan_OnEditCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
            Me.gridSalinPesanan.EditItemIndex = e.Item.ItemIndex
            Me._Open()
        End Sub

        Public Sub gridSalinPesanan_OnCancelCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
            ' An index of -1 leaves no row in edit mode.
            Me.gridSalinPesanan.EditItemIndex = CType(-1, Integer)
            Me._Open()
        End Sub

        Public Sub gridSalinPesanan_OnDeleteCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        End Sub

        Public Sub gridSalinPesanan_OnUpdateCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        End Sub

        ''' <summary>
        ''' The new page index must be set before _Open rebinds, otherwise the old page would be
        ''' shown again.
        ''' </summary>
        Public Sub gridSalinPesanan_OnPageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
            Me.gridSalinPesanan.CurrentPageIndex = e.NewPageIndex
            Me._Open()
        End Sub
#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Returns True only when key "i" is present and non-empty. Len of Nothing is 0, so a
        ''' missing key counts the same as an empty one.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            Me._kodeSupplier = Me.Request.QueryString.Item("i") 'Kode Supplier
            Me._postingtrm = False
            Return Len(Me._kodeSupplier) > 0
        End Function

        Private Sub prepareScreen()
            '' nothing on special control in the header
        End Sub

        Private Sub _Open()
            If (Len(Me._kodeSupplier) = 0) Then Exit Sub
            Dim IDSupplier As New SqlString(Me._kodeSupplier)
            Dim supplierPOStatus As New SqlBoolean(Me._postingtrm)
            Dim dt As DataTable

            Dim objPesanan As New BussinessRules.pesananHD
            With objPesanan
                .Kdsupplier = IDSupplier
                .Postingtrm = supplierPOStatus
                dt = .SelectByKdSupplier(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End With

            ' SelectByKdSupplier is called a second time here. The first result feeds the grid,
            ' while this call decides the header and comes before Namasupplier is read.
            If (objPesanan.SelectByKdSupplier(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                ' Both values are HTML-encoded because they are written into label markup next to
                ' literal bold tags.
                lblKodeSupplier.Text = "<B>" & Server.HtmlEncode(_kodeSupplier) & "</B>"
                lblNamaSupplier.Text = "<B>" & Server.HtmlEncode(objPesanan.Namasupplier.Value) & "</B>"

            Else
                ' When no orders are found, the code is shown in parentheses and the supplier name
                ' is blanked.
                lblKodeSupplier.Text = "<B>" & "(" & Server.HtmlEncode(_kodeSupplier) & ")" & "</B>"
                lblNamaSupplier.Text = ""
            End If

            objPesanan.Dispose()
            objPesanan = Nothing

            With Me.gridSalinPesanan
                .DataSource = dt.DefaultView
                .DataBind()
            End With
        End Sub


#End Region

    End Class

End Namespace
