' Shows outpatient ("Rawat Jalan") pharmacy prices, either for one item typed by code or for a
' grid of items picked by a search key. It can also recompute each item's stored stock price as a
' weighted average of its receipts. On first load the page checks access, fills the class dropdown
' and the search list. Grid rows are priced per item through Price.GetItemPrice for the selected
' class, and the resulting DataView is kept in Session("DictatedDV") so the sort handlers can
' re-sort it without querying again. Changing the class re-prices the single item and empties the
' grid.
#Region " Imports "

Imports System.Data
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.Common.Validation
Imports DRAVANIX.BussinessRules

Imports System.Drawing
Imports System.Drawing.Color
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Text
Imports System.Web

Imports Telerik.Web.UI

#End Region

Namespace Web.secure.transaksi.Farmasi.Informasi.InformasiHargaRJ

#Region " Class Member Declarations "

Public Partial Class InformasiHargaRJ
    Inherits PageBase

    ''' <summary>
    ''' Checked on first load through the page's default indexer; a False result there throws the
    ''' access-denied message.
    ''' </summary>
    Private ModuleID As String = "83045"

#End Region

#Region " Page Events Handler "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '------------------------------------------------------------------------------------------------
    '   Event Handler Page init ()
    '------------------------------------------------------------------------------------------------
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

    '------------------------------------------------------------------------------------------------
    '   Event Handler Page Load ()
    '------------------------------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request, so postbacks from the buttons, text box and
        ' dropdown skip both the access check and the rebinding.
        If IsPostBack Then
            Exit Sub
        Else
            If Not Me(ModuleID.Trim) Then
                Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
            End If
            ' Passes the text box's client ID to the client-side item dialog so the script can
            ' address that box.
            lbtnKodeItem.Attributes.Add("OnClick", "ShowDialogItemAll('" & txtKodeItem.ClientID & "');")
            SetDropDownListToKelas(ddlKelas)
            ' The default class comes from the "kdkelasrj" setting, so the first prices shown use
            ' that class.
            ddlKelas.SelectedValue = GetSettingParameter("kdkelasrj", "RS_")
            Call _GetSearchList()
            Me.DataBind()
        End If
    End Sub

    Private Sub btnCountHpr_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCountHpr.Click
        Call _CountHpr()
    End Sub
    ''' <summary>
    ''' Builds the grid for the items matching searchkey: each row gets its "hna+ppn" value raised
    ''' by PPn and a new "Rawat Jalan" price for the class chosen in ddlKelas. The default "A"
    ''' applies when no key is given.
    ''' </summary>
    Private Sub UpdateViewgridInformasiHarga(Optional ByVal searchkey As String = "A")
        Dim myBusRule As New inventoryItem
        Dim dtItem As DataTable
        With myBusRule
            .KdBarang = Trim(searchkey)
            dtItem = .SelectForInformasiHarga
        End With
        myBusRule.Dispose()
        myBusRule = Nothing

        'Agar kolom ini bisa dilakukan binding nilai
        dtItem.Columns.Add("Rawat Jalan", GetType(Decimal))
        ' Select() with no filter returns every row as an array, which lets the loop write into
        ' the rows by index.
        Dim dataRows() As DataRow
        dataRows = dtItem.Select()

        If dataRows.Length > 0 Then
            Dim i As Integer = 1
            Dim hna As Double = 0.0
            Dim currentKdBarang As String = String.Empty
            Dim joinField As String = String.Empty
            Dim rawatJalan As Double = 0.0
            Dim hnaPpn As Double = SetVar_PPn
            Dim dblHna As Double = 0.0
            Dim dblRJ As Double = 0.0

            ' The counter is one-based, so each access uses i - 1.
            While (i <= dataRows.Length)
                currentKdBarang = dataRows(i - 1)("kode")
                hna = dataRows(i - 1)("hna+ppn")
                ' SetVar_PPn is used as a percentage, for example 10000 with PPn 10 gives 10000 *
                ' 1.10 = 11000, stored as "11,000.00".
                dblHna = hna * (1 + (SetVar_PPn / 100))
                dataRows(i - 1)("hna+ppn") = Format(dblHna, "#,##0.00")
                ' Reset per row so an item that is not found shows 0.00 and does not carry the
                ' previous row's price.
                dblRJ = 0.0

                'Mengisi Rawat Jalan
                Dim myBusRuleRJ As New inventoryItem
                With myBusRuleRJ
                    .KdBarang = Trim(currentKdBarang)
                    ' The price lookup runs only when the item code resolves to an item record;
                    ' otherwise the outpatient price stays 0.
                    If .SelectOne.Rows.Count > 0 Then
                        Dim itemPriceRJ As DRAVANIX.BussinessRules.Price = DRAVANIX.BussinessRules.Price.GetItemPrice("", "FM_", _
                                                                                                                  currentKdBarang, _
                                                                                                                  "FM_", _
                                                                                                                  GetSettingParameter("kdpnjfarmasi", "RS_"), _
                                                                                                                  ddlKelas.SelectedValue, _
                                                                                                                  "", _
                                                                                                                  Date.Now, _
                                                                                                                  "", "", "")
                        ' komptr1 of the returned price is what this page shows as the outpatient
                        ' price.
                        dblRJ = Convert.ToDouble(itemPriceRJ.komptr1)
                    End If
                End With
                myBusRuleRJ.Dispose()
                myBusRuleRJ = Nothing
                dataRows(i - 1)("Rawat Jalan") = Format(dblRJ, "#,##0.00")

                i = i + 1
            End While
        End If
        gridInformasiHarga.DataSource = dtItem.DefaultView
        gridInformasiHarga.DataBind()
        ' Kept in session for BindDataGrid, which re-sorts this view on later postbacks.
        Session("DictatedDV") = dtItem.DefaultView
    End Sub
    ''' <summary>
    ''' Handles a search-list command; the command name itself is the search key passed on to the
    ''' grid query.
    ''' </summary>
    Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As DataListCommandEventArgs)
        UpdateViewgridInformasiHarga(e.CommandName)
    End Sub
    ''' <summary>
    ''' Binds the keys offered in listSearch; their commands come back through
    ''' HandleItemSearchCommand.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim myBusRule As New inventoryItem
        Dim dtList As DataTable

        With myBusRule
            dtList = .SelectForSearchList()
        End With
        myBusRule.Dispose()
        myBusRule = Nothing

        listSearch.DataSource = dtList
        listSearch.DataBind()
    End Sub
    ''' <summary>
    ''' Recomputes every item's stock price (HPR) as the quantity-weighted average of its receipts.
    ''' One connection is opened once and shared by the item query, the per-item receipt query and
    ''' the update. An exception ends the loop, is published and is not rethrown, and updates
    ''' already made stay in place. The connection is always closed in Finally.
    ''' </summary>
    Private Sub _CountHpr()
        Dim conn As New SqlClient.SqlConnection(ConnectionString)
        Dim cmd As New SqlClient.SqlCommand
        Dim param As String

        '--Set parameters
        Dim sqlstrBuilder As New StringBuilder
        sqlstrBuilder.Append("spfm_GetItem")

        Dim sqlstrBuilder2 As New StringBuilder
        sqlstrBuilder2.Append("spfm_UpdateHpr")

        Dim sqlstrBuilder3 As New StringBuilder
        sqlstrBuilder3.Append("spfm_GetLastReceive")

        With cmd
            .CommandText = sqlstrBuilder.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
        End With

        ' Holds the full item list from spfm_GetItem; each row's "kdbarang" drives one receipt
        ' query and at most one update.
        Dim dt As New DataTable("Item")
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        conn.Open()
        Try
            da.Fill(dt)
            Dim rows() As DataRow = dt.Select()
            Dim rowctr As Integer = 1
            If rows.Length > 0 Then
                While (rowctr <= rows.Length)
                    Dim skdbarang As New SqlTypes.SqlString(ProcessNull.GetString(rows(rowctr - 1).Item("kdbarang")))
                    Dim cmd3 As New System.Data.SqlClient.SqlCommand
                    With cmd3
                        .CommandText = sqlstrBuilder3.ToString
                        .CommandType = System.Data.CommandType.StoredProcedure
                        .Connection = conn
                        ' The item code goes in as a fixed-length Char(10) input parameter.
                        .Parameters.Add(New System.Data.SqlClient.SqlParameter("@skdbarang", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, skdbarang))
                    End With

                    Dim dtTmp As New DataTable("tblReceive")
                    Dim daTmp As New SqlClient.SqlDataAdapter(cmd3)
                    daTmp.Fill(dtTmp)
                    Dim dRows() As DataRow = dtTmp.Select()
                    Dim rctr As Integer = 1
                    ' These totals are declared inside the item loop, so they start from zero for
                    ' each item.
                    Dim qty, price, tqty, subtotal As Double
                    qty = 0.0 : price = 0.0 : tqty = 0.0 : subtotal = 0.0

                    If dRows.Length > 0 Then
                        Dim dRow As DataRow
                        While (rctr <= dRows.Length)
                            dRow = dRows(rctr - 1)
                            ' Null quantities or prices are read as numbers through ProcessNull
                            ' and enter the sums like any other value.
                            qty = ProcessNull.GetDouble(dRow("qtykc"))
                            price = ProcessNull.GetDouble(dRow("hargakc"))
                            tqty += qty
                            subtotal += (price * qty)
                            rctr += 1
                        End While
                    End If
                    ' With no receipts tqty is 0 and there is no average to compute, so the
                    ' item's stored price is left as it is and the loop goes on.
                    If tqty <> 0 Then
                    ' Weighted average, for example receipts of 10 at 1000 and 30 at 1200 give
                    ' subtotal 46000 and tqty 40, so hpr = 1150.
                    Dim hpr As New SqlTypes.SqlMoney(subtotal / tqty)
                    Dim cmd2 As New System.Data.SqlClient.SqlCommand
                    With cmd2
                        .CommandText = sqlstrBuilder2.ToString
                        .CommandType = System.Data.CommandType.StoredProcedure
                        .Connection = conn
                        .Parameters.Add(New System.Data.SqlClient.SqlParameter("@skdBarang", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, skdbarang))
                        ' Sent as SQL money with precision 19 and scale 4, the same type the
                        ' average was wrapped in above.
                        .Parameters.Add(New System.Data.SqlClient.SqlParameter("@curhargastock", System.Data.SqlDbType.Money, 8, System.Data.ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", System.Data.DataRowVersion.Proposed, hpr))
                        .ExecuteNonQuery()
                    End With
                    End If
                    ' Advances to the next item whether or not an update was made.
                    rowctr += 1
                End While
            End If
        Catch ex As Exception
            ' Published but not rethrown, so the page carries on and shows nothing about how many
            ' items were updated.
            ExceptionManager.Publish(ex)
        Finally
            conn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the single-item fields from the code typed in txtKodeItem. It also runs from
    ''' ddlKelas_SelectedIndexChanged with Nothing for both arguments, so it must not use sender or
    ''' e.
    ''' </summary>
    Private Sub txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeItem.TextChanged

        Dim myBusRule As New DRAVANIX.BussinessRules.inventoryItem
        With myBusRule
            .KdBarang = Trim(txtKodeItem.Text)
            If .SelectOne().Rows.Count > 0 Then
                ' satuan and several other locals below are assigned but never read; the unit text
                ' comes from the StdfieldDT lookup further down.
                Dim satuan As String = .Satuankc.Value
                Dim hrgRAD As Double = Convert.ToDouble(.Hargadsr.Value)
                Dim kodeBarang As String = Trim(txtKodeItem.Text)
                Dim namaBarang As String = String.Empty
                Dim ckdBrg As Double = 0.0
                Dim hnaPpn As Double = SetVar_PPn
                Dim hargaRAD As Double = 0.0
                Dim rawatJalan As Double = 0.0
                ' Base price Hargadsr plus PPn, for example 5000 with PPn 10 gives 5500.00 in
                ' txtHna.
                hargaRAD = hrgRAD * (1 + (SetVar_PPn / 100))

                'Mengisi Rawat Jalan
                Dim itemPriceRJ As DRAVANIX.BussinessRules.Price = DRAVANIX.BussinessRules.Price.GetItemPrice("", "FM_", _
                                                                                                                  txtKodeItem.Text.Trim, _
                                                                                                                  "FM_", _
                                                                                                                  GetSettingParameter("kdpnjfarmasi", "RS_"), _
                                                                                                                  ddlKelas.SelectedValue, _
                                                                                                                  "", _
                                                                                                                  Date.Now, _
                                                                                                                  "", "", "")
                rawatJalan = Convert.ToDouble(itemPriceRJ.komptr1)
                txtNamaItem.Text = .Nmdesc1.Value.Trim
                ' Turns the item's unit code into its display name through the "SATUAN" field
                ' lookup.
                Dim query2 As New StdfieldDT
                query2.KdField = "SATUAN"
                query2.KdUser = .Satuankc.Value.Trim
                query2.SelectOne()
                txtSatuan.Text = query2.NmKdUser.Value.Trim
                txtHna.Text = Format(hargaRAD, "#,##0.00")
                txtRJ.Text = Format(rawatJalan, "#,##0.00")
            Else
                ' An unknown or empty code clears the text fields and shows 0.00 prices, so no
                ' values stay behind from an earlier item.
                txtNamaItem.Text = String.Empty
                txtSatuan.Text = String.Empty
                txtHna.Text = Format(0, "#,##0.00")
                txtRJ.Text = Format(0, "#,##0.00")
            End If
        End With
        myBusRule.Dispose()
        myBusRule = Nothing
    End Sub


#Region " Sort Handlers "
    ''' <summary>
    ''' Sorting on a new column starts ascending, and clicking the same column again flips between
    ''' asc and desc. Both values are kept in session across postbacks.
    ''' </summary>
    Private Sub gridInformasiHarga_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridInformasiHarga.SortCommand
        Dim sortExp, sortDir As String
        sortExp = CType(Session("SortExp"), String)
        sortDir = CType(Session("SortDir"), String)
        If sortExp <> e.SortExpression Then
            sortExp = e.SortExpression
            sortDir = "asc"
        Else
            If sortDir = "asc" Then
                sortDir = "desc"
            Else
                sortDir = "asc"
            End If
        End If
        Session("SortExp") = sortExp
        Session("SortDir") = sortDir
        ' For example "nama desc", a sort string in DataView.Sort format.
        BindDataGrid(sortExp + " " + sortDir)
    End Sub

    ''' <summary>
    ''' Re-binds the DataView saved by UpdateViewgridInformasiHarga instead of querying again. A
    ''' non-empty expression replaces its sort, and the view is saved back to session.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView
        dv = CType(Session("DictatedDV"), DataView)
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If
        gridInformasiHarga.DataSource = dv
        gridInformasiHarga.DataBind()
    End Sub

    ''' <summary>
    ''' The single item is re-priced for the new class, and the grid is emptied because its prices
    ''' were computed for the previous class.
    ''' </summary>
    Private Sub ddlKelas_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlKelas.SelectedIndexChanged
        Call txtKodeItem_TextChanged(Nothing, Nothing)
        gridInformasiHarga.DataSource = Nothing
        gridInformasiHarga.DataBind()
    End Sub
#End Region

End Class
End Namespace

#End Region
