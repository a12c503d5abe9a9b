' Lists the lines of a single prescription, named by the "nr" query value, with a computed
' subtotal for each line and a total label. Only the first request does the work: it copies the
' number into txtNoResep, looks up the patient name, then queries and computes the lines. The
' resulting DataView is kept in session so that later sort clicks only reorder and rebind it. Sort
' state goes into "SortExp" and "SortDir", so each click can tell a new column from a repeated
' one.
Namespace Web.utilities.Rekalkulasi
Partial Class InfoResepRD
    Inherits PageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Holds the raw "nr" value. _openHeader trims it into txtNoResep, which is what the grid query
    ''' uses.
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
        ' Postbacks come only from sorting, which rebinds from the session view, so nothing here
        ' needs to run again.
        If IsPostBack Then Exit Sub
        ' A blank number leaves the name label untouched, yet the grid query still runs with the
        ' current txtNoResep text.
        Dim result As Boolean = ReadQueryString()
        If result Then
            _openHeader()
        Else

        End If
        _updateViewGrid()
        DataBind()
    End Sub

    Private Function ReadQueryString() As Boolean
        _noResep = Request.QueryString("nr")
        ' A missing parameter comes back as an empty string after Trim, so the check returns
        ' False.
        Return Len(Trim(_noResep)) > 0
    End Function

    Private Sub _openHeader()
        txtNoResep.Text = _noResep.Trim

        Dim resep As New DRAVANIX.BussinessRules.RawatDarurat.resepHd
        With resep
            .Noresep = New SqlTypes.SqlString(txtNoResep.Text.Trim)
            ' Each lookup only goes on when the one before found a row. Any empty result leaves
            ' lblNama empty.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim reg As New DRAVANIX.BussinessRules.Registrasi
                reg.noreg = .Noreg
                If reg.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Dim pasien As New DRAVANIX.BussinessRules.Pasien
                    pasien.Norm = reg.Norm
                    If pasien.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        ' The name is shown as Nama and Marga joined by one space.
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
        Dim resep As New DRAVANIX.BussinessRules.RawatDarurat.resepDt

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
        ' The subtotal column has to exist before rows are filled. It is never written back to the
        ' database.
        dtResep.Columns.Add("subtotal", GetType(Decimal))

        drItem = dtResep.Select
        If drItem.Length > 0 Then
            ' A one-based loop, hence the i - 1 indexing.
            For i = 1 To drItem.Length
                hasil = drItem(i - 1).Item("hasil")
                hargajual = drItem(i - 1).Item("hargajual")
                selisih = drItem(i - 1).Item("selisih")
                diskonpc = drItem(i - 1).Item("diskonpc")
                embalace = drItem(i - 1).Item("embalace")
                embalaceO = drItem(i - 1).Item("embalaceO")
                uangr = drItem(i - 1).Item("uangr")
                ' The discounted quantity times sale price goes through CommonFunction.pbulat with
                ' 50, and embalace, embalaceO and uangr are added outside that call. With hasil 3,
                ' hargajual 2000 and diskonpc 0, the value passed in is 6000.
                du = CommonFunction.pbulat(hasil * hargajual * (1 - (diskonpc / 100)), 50) + embalace + embalaceO + uangr
                ' Uses the same discount factor as the sale part and carries no fees. With hasil
                ' 3, selisih 500 and diskonpc 20, the value passed in is 1200.
                ds = CommonFunction.pbulat(hasil * selisih * (1 - (diskonpc / 100)), 50)
                totalu = totalu + du
                totals = totals + ds
                drItem(i - 1).Item("subtotal") = du + ds
            Next
        End If
        ' Shows both running totals together, so it matches the sum of the subtotal column.
        lblTotal.Text = Format((totalu + totals), "#,##0.00")
        gridResep.DataSource = dtResep.DefaultView
        gridResep.DataBind()
        ' The sort handler rebinds from this stored view. The key belongs to this page, so the
        ' other recalculation pages do not replace it.
        Session("InfoResepRD.DV") = dtResep.DefaultView
    End Sub

    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        ' Both are empty before the first sort, so that click is seen as a new column and starts
        ' ascending.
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
        ' For example, "hasil asc" is applied as the DataView sort.
        BindDataGrid(SortField + " " + SortAscending)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim MyDV As Data.DataView = Session("InfoResepRD.DV")
        ' With no stored view, for example after the session ends, the table is queried and
        ' computed again, which also stores the view anew.
        If MyDV Is Nothing Then
            _updateViewGrid()
            MyDV = Session("InfoResepRD.DV")
        End If
        ' With no expression, the grid is rebound in its current order.
        If sortExpression.Length > 0 Then
            MyDV.Sort = sortExpression
            Session("InfoResepRD.DV") = MyDV
        End If

        gridResep.DataSource = MyDV
        gridResep.DataBind()
    End Sub


End Class
End Namespace
