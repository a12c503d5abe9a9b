' Shows one prescription return, chosen by the query-string value "nr". The first load fills in
' the patient name through the return header, registration and patient lookups. It then shows a
' grid of return lines, where each row's jumlah is copied into subtotal and summed into the total.
' The view is kept under the session key "InfoReturDV" for re-sorting on postback, while the sort
' column and direction keys are shared with InfoResep.
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.RawatInap

Namespace Web.secure.utilities.VerifikasiResepRI

    Public Class InfoRetur
        Inherits PageBase

        ''' <summary>
        ''' Raw "nr" query value; it becomes Nobukti on both the header and detail objects.
        ''' </summary>
        Private _noRetur As String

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
            ' On postback nothing is reloaded; only the sort handler rebinds, from the session
            ' view.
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
            _noRetur = Request.QueryString("nr")
            ' A missing or whitespace-only "nr" gives False, so the header lookup is skipped.
            Return (Len(Trim(_noRetur)) > 0)
        End Function

        Private Sub _openHeader()
            Me.txtNoRetur.Text = _noRetur.Trim
            Dim oRsHeader As New returResepRiHD
            With oRsHeader
                .Nobukti = Me.txtNoRetur.Text.Trim
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    'cek pasien
                    Dim oReg As New RawatInap.Registrasi
                    ' The return header's NoReg leads to the registration, whose Norm then selects
                    ' the patient; any empty result blanks the name.
                    oReg.Noreg = oRsHeader.NoReg
                    If oReg.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        Dim oPasien As New Pasien
                        oPasien.Norm = oReg.Norm
                        If oPasien.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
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
            With New returResepRiDT
                Dim dt As DataTable
                Dim TotJumlah As Double = 0
                Dim Jumlah As Double = 0
                Dim r As DataRow()
                Dim i As Integer

                .Nobukti = Trim(txtNoRetur.Text)

                dt = .SelectByNoBukti()
                ' The detail object is released once its table is returned.
                .Dispose()

                ' subtotal is added only in memory and equals jumlah for every row.
                dt.Columns.Add("subtotal", GetType(Decimal))

                r = dt.Select()
                If r.Length > 0 Then
                    For i = 1 To r.Length
                        ' Example: rows with jumlah 1500 and 2500 get subtotals 1500 and 2500 and
                        ' a total of 4,000.00.
                        Jumlah = r(i - 1).Item("jumlah")

                        TotJumlah += Jumlah
                        r(i - 1).Item("subtotal") = Jumlah
                    Next
                End If

                Me.lblTotal.Text = Format(TotJumlah, "#,##0.00")

                Me.gridReturResep.DataSource = dt.DefaultView
                Me.gridReturResep.DataBind()

                ' This page keeps its own session key, so a view stored by InfoResep or
                ' Verifikasi is not the one sorted here.
                Session("InfoReturDV") = dt.DefaultView
            End With
        End Sub

        ''' <summary>
        ''' Same toggle as InfoResep: a repeat click on the stored column flips direction and a new
        ''' column starts at asc. A column last sorted on InfoResep also counts as a repeat here.
        ''' </summary>
        Private Sub gridReturResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReturResep.SortCommand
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
        ''' Re-sorts the view saved by _updateViewGrid and saves it back, so later postbacks keep
        ''' the order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView = CType(Session("InfoReturDV"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("InfoReturDV") = dv
            End If
            gridReturResep.DataSource = dv
            gridReturResep.DataBind()
        End Sub

#End Region

    End Class
End Namespace
