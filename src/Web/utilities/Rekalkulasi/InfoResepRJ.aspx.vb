' Builds a grid of one prescription's lines from the "nr" query value, adding a computed subtotal
' to each line and a grand total label. The first request fills txtNoResep and the patient name,
' then runs the line query and the per-line calculation. The computed DataView is saved in
' session, and sort clicks reorder that saved view through BindDataGrid without a new query.
' "SortExp" and "SortDir" in session remember the last sort so that a repeated click reverses the
' direction.
Namespace Web.utilities.Rekalkulasi
Partial Class InfoResepRJ
    Inherits PageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The "nr" value as read. _openHeader trims it into txtNoResep, which _updateViewGrid uses for
    ''' its query.
    ''' </summary>
    Private _noResep As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub



    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sort postbacks rebind from the session view, so the queries and calculation run only on
        ' the first visit.
        If IsPostBack Then Exit Sub
        Dim result As Boolean = ReadQueryString()
        ' Without a number the name lookup is skipped, but the grid still runs with whatever
        ' txtNoResep contains.
        If result Then
            _openHeader()
        Else

        End If
        _updateViewGrid()
        DataBind()
    End Sub

    Private Function ReadQueryString() As Boolean
        _noResep = Request.QueryString("nr")
        ' An absent parameter trims to an empty string, so this returns False and does not throw.
        Return Len(Trim(_noResep)) > 0
    End Function

    Private Sub _openHeader()
        txtNoResep.Text = _noResep.Trim

        Dim resep As New DRAVANIX.BussinessRules.resepHd
        With resep
            .Noresep = New SqlTypes.SqlString(txtNoResep.Text.Trim)
            ' Header, registration and patient are read in turn. If any step finds no row, lblNama
            ' is set to empty.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim reg As New DRAVANIX.BussinessRules.Registrasi
                reg.noreg = .Noreg
                If reg.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Dim pasien As New DRAVANIX.BussinessRules.Pasien
                    pasien.Norm = reg.Norm
                    If pasien.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        ' Displays Nama, a space, then Marga, both trimmed.
                        lblNama.Text = pasien.Nama.Value.Trim + " " + pasien.Marga.Value.Trim
                    Else
                        lblNama.Text = String.Empty
                    End If
                Else
                    lblNama.Text = String.Empty
                End If
            Else
                lblNama.Text = String.Empty
            End If
        End With
    End Sub

    Private Sub _updateViewGrid()

        Dim dtResep As Data.DataTable
        Dim resep As New DRAVANIX.BussinessRules.resepDt

        Dim du As Double = 0
        Dim ds As Double = 0
        Dim totalu As Double = 0
        Dim totals As Double = 0

        Dim hasil As Double = 0

        Dim drItem As Data.DataRow()
        Dim hargajual As Decimal = 0

        Dim diskonpc As Double = 0

        Dim embalace As Double = 0
        Dim embalaceO As Double = 0
        Dim uangr As Double = 0

        Dim selisih As Decimal = 0

        Dim i As Integer

        With resep
            .Noresep = Trim(txtNoResep.Text)
            dtResep = .SelectByNoResep()
        End With
        resep.Dispose()
        resep = Nothing
        ' Added before the loop because every row gets a subtotal written into it. It lives only
        ' in this table.
        dtResep.Columns.Add("subtotal", GetType(Decimal))

        drItem = dtResep.Select
        If drItem.Length > 0 Then
            ' A one-based loop, so each row is read at i - 1.
            For i = 1 To drItem.Length
                hasil = drItem(i - 1).Item("hasil")
                hargajual = drItem(i - 1).Item("hargajual")
                selisih = drItem(i - 1).Item("selisih")
                diskonpc = drItem(i - 1).Item("diskonpc")
                embalace = drItem(i - 1).Item("embalace")
                embalaceO = drItem(i - 1).Item("embalaceO")
                uangr = drItem(i - 1).Item("uangr")
                ' Quantity times sale price times the discount factor is passed to
                ' CommonFunction.pbulat with 50, and the three fee columns are added to its
                ' result. With hasil 1, hargajual 7500 and diskonpc 50, the value passed in is
                ' 3750.
                du = CommonFunction.pbulat(hasil * hargajual * (1 - (diskonpc / 100)), 50) + embalace + embalaceO + uangr
                ' The difference price gets the same discount factor and no fees. With hasil 4,
                ' selisih 250 and diskonpc 0, the value passed in is 1000.
                ds = CommonFunction.pbulat(hasil * selisih * (1 - (diskonpc / 100)), 50)
                totalu = totalu + du
                totals = totals + ds
                drItem(i - 1).Item("subtotal") = du + ds
            Next
        End If
        ' The two totals together equal the sum of the subtotal column.
        lblTotal.Text = Format((totalu + totals), "#,##0.00")
        gridResep.DataSource = dtResep.DefaultView
        gridResep.DataBind()
        ' Sorting rebinds from this view without a new query. The key belongs to this page, so
        ' other recalculation pages do not replace it.
        Session("InfoResepRJ.DV") = dtResep.DefaultView
    End Sub

    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        ' Empty on the first click, so that click counts as a new column and sorts ascending.
        Dim SortField As String = Session("SortExp")
        Dim SortAscending As String = Session("SortDir")

        ' if sort expression changes, set order to "asc"
        If SortField <> e.SortExpression Then
            SortField = e.SortExpression
            SortAscending = "asc"
            ' if sort expression is the same, reverse order
        Else
            If SortAscending = "asc" Then
                SortAscending = "desc"
            Else
                SortAscending = "asc"
            End If
        End If

        ' Return new sort values
        Session("SortExp") = SortField
        Session("SortDir") = SortAscending
        ' Produces a DataView sort string such as "subtotal desc".
        BindDataGrid(SortField + " " + SortAscending)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim MyDV As Data.DataView = Session("InfoResepRJ.DV")
        ' When the saved view is gone, for example after the session resets, it is computed again
        ' and saved before the sort is applied.
        If MyDV Is Nothing Then
            _updateViewGrid()
            MyDV = Session("InfoResepRJ.DV")
        End If
        ' An empty expression rebinds without changing the order.
        If sortExpression.Length > 0 Then
            MyDV.Sort = sortExpression
            Session("InfoResepRJ.DV") = MyDV
        End If

        gridResep.DataSource = MyDV
        gridResep.DataBind()
    End Sub


End Class
End Namespace
