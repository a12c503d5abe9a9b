' Shows one inpatient prescription, chosen by the query-string value "nr". The first load fills in
' the patient name through three chained lookups: prescription header, then registration, then
' patient. It then fills a detail grid with per-row subtotals and a grand total. The grid's
' DataView is saved under the session key "InfoResepDV", and the sort handler re-sorts that saved
' view on postback without querying again, so _updateViewGrid must already have run in the same
' session. The sort column and direction are kept in session keys that InfoRetur also uses.
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.RawatInap

Namespace Web.secure.utilities.VerifikasiResepRI

    Public Class InfoResep
        Inherits PageBase

        ''' <summary>
        ''' Raw "nr" query value; it is Nothing when the parameter is absent.
        ''' </summary>
        Private _noResep As String

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            InitializeComponent()
        End Sub

#Region " Web Form Designer Generated Code "

        Private designerPlaceholderDeclaration As System.Object

        '''<summary>
        '''InitializeComponent required method for Designer support - Do not modify
        '''the contents of this method with the code editor.
        '''</summary>
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

#End Region

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' On postback nothing is reloaded; sorting rebinds from the view saved in session.
            If IsPostBack Then Return

            Dim isSuccess As Boolean = ReadQueryString()
            If isSuccess = True Then
                _openHeader()
            End If

            Me._updateViewGrid()
            Me.DataBind()
        End Sub

#Region "Private Methods"

        Private Function ReadQueryString() As Boolean
            _noResep = Request.QueryString("nr")
            ' VB Trim and Len treat Nothing as empty, so a missing or blank "nr" returns False and
            ' the header lookup is skipped.
            Return (Len(Trim(_noResep)) > 0)
        End Function

        Private Sub _openHeader()
            Me.txtNoResep.Text = _noResep.Trim
            Dim oRsHeader As New ResepRiHd
            With oRsHeader
                .Noresep = Me.txtNoResep.Text.Trim
                ' Each later key is read from the object whose SelectOne has just returned rows; a
                ' miss at any of the three steps leaves the name blank.
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    'cek pasien
                    Dim oReg As New RawatInap.Registrasi
                    oReg.Noreg = oRsHeader.Noreg
                    If oReg.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        Dim oPasien As New Pasien
                        oPasien.Norm = oReg.Norm
                        If oPasien.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            ' The name is Nama and Marga, each trimmed, joined by one space.
                            Me.lblNama.Text = oPasien.Nama.Value.Trim & " " & oPasien.Marga.Value.Trim
                        Else
                            Me.lblNama.Text = String.Empty
                        End If
                    Else
                        Me.lblNama.Text = String.Empty
                    End If
                Else
                    Me.lblNama.Text = String.Empty
                End If
            End With
        End Sub

        Private Sub _updateViewGrid()
            With New ResepRiDt
                Dim dt As DataTable
                Dim dblCrCost As Double = 0
                Dim dblDRCost As Double = 0
                Dim dblTotCrCost As Double = 0
                Dim dblTotDRCost As Double = 0
                Dim hasil As Double = 0
                Dim hargaJual As Decimal = 0
                Dim selisih As Decimal = 0
                Dim dblDiskon As Double = 0
                Dim dblEmb As Double = 0
                Dim dblEmbO As Double = 0
                Dim r As DataRow()
                Dim i As Integer
                Dim UangR As Double = 0

                .Noresep = Trim(txtNoResep.Text)

                dt = .SelectByNoResep(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                ' The detail object is released right after the query; only the returned table is
                ' used below.
                .Dispose()

                ' subtotal exists only in this in-memory table and is filled row by row below.
                dt.Columns.Add("subtotal", GetType(Decimal))

                r = dt.Select()

                If r.Length > 0 Then
                    For i = 1 To r.Length
                        hasil = r(i - 1).Item("hasil")
                        hargaJual = r(i - 1).Item("hargajual")
                        selisih = r(i - 1).Item("selisih")
                        dblDiskon = r(i - 1).Item("diskonpc")
                        dblEmb = r(i - 1).Item("embalace")
                        dblEmbO = r(i - 1).Item("embalaceO")
                        UangR = r(i - 1).Item("uangr")
                        ' Example: hasil 2, hargajual 10000 and diskonpc 10 give 2 × 10000 × 0.9 =
                        ' 18000, which goes to CommonFunction.pbulat with 50; embalace, embalaceO
                        ' and uangr are added after that call.
                        dblCrCost = CommonFunction.pbulat((hasil * hargaJual * (1 - (dblDiskon / 100))), 50) + dblEmb + dblEmbO + UangR
                        ' This second part uses selisih in place of hargajual, with the same
                        ' discount, and adds no embalace or uangr amounts.
                        dblDRCost = CommonFunction.pbulat((hasil * selisih * (1 - (dblDiskon / 100))), 50)
                        dblTotCrCost += dblCrCost
                        dblTotDRCost += dblDRCost

                        ' Each row's subtotal is the sum of both parts, so the grid rows add up to
                        ' lblTotal.
                        r(i - 1).Item("subtotal") = dblCrCost + dblDRCost
                    Next
                End If

                ' Digit grouping and two decimals: for example, 18250 shows as 18,250.00 under an
                ' English culture.
                Me.lblTotal.Text = Format(dblTotCrCost + dblTotDRCost, "#,##0.00")

                Me.gridResep.DataSource = dt.DefaultView
                Me.gridResep.DataBind()

                ' This page keeps its own session key, so a view stored by InfoRetur is not the
                ' one sorted here.
                Session("InfoResepDV") = dt.DefaultView
            End With
        End Sub

        ''' <summary>
        ''' Clicking the column already stored in SortExp flips asc/desc; any other column starts at
        ''' asc. SortExp is shared with InfoRetur, so a column name last sorted there counts as a
        ''' repeat click here.
        ''' </summary>
        Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
            Dim sortExpression As String = CType(Session("SortExp"), String)
            Dim sortDirection As String = CType(Session("SortDir"), String)

            If sortExpression <> e.SortExpression Then
                sortExpression = e.SortExpression
                sortDirection = "asc"
            Else
                If sortDirection = "asc" Then
                    sortDirection = "desc"
                Else
                    sortDirection = "asc"
                End If
            End If

            Session("SortExp") = sortExpression
            Session("SortDir") = sortDirection

            BindDataGrid(sortExpression + " " + sortDirection)
        End Sub

        ''' <summary>
        ''' Applies the expression to the saved view and stores it back, so the order persists
        ''' across later postbacks; an empty expression rebinds the view unchanged.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView = CType(Session("InfoResepDV"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("InfoResepDV") = dv
            End If
            gridResep.DataSource = dv
            gridResep.DataBind()
        End Sub


#End Region

    End Class
End Namespace
