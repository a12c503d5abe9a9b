' Shows a price list for inventory items matched by a search key, adding a computed selling price
' for each class, and recalculates each item's stock price from its receipts. On first load the
' page fills a search list. A command from that list passes its command name as the key that
' filters the price grid. A button runs the stock-price recalculation, which reads the items,
' reads each item's receipts and writes back a weighted average price, all through stored
' procedures on one shared connection.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common

Namespace Web
Public Class InformasiHargaRI
    Inherits PageBase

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The page's default indexer must return True for this key, or the request fails with the
        ' access-denied message before any data loads.
        If Not Me("252B") Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' On postbacks the search list and grid keep their view state, so only the first request
        ' loads and binds them.
        If IsPostBack Then
            Exit Sub
        End If

        _GetSearchList()

        Me.DataBind()

    End Sub

    Private Sub btnCountHpr_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCountHpr.Click

        _CountHpr()

    End Sub

    ''' <summary>
    ''' Builds the price grid for items matched by the search key, which defaults to "A" when no key
    ''' is passed. Each class returned by Kelas.SelectAll becomes an extra Decimal column that holds
    ''' that class's selling price for the row.
    ''' </summary>
    Private Sub UpdateViewgridInformasiHarga(Optional ByVal searchkey As String = "A")

        Dim m As New DRAVANIX.BussinessRules.inventoryItem
        Dim dv As DataTable
        With m
            .KdBarang = Trim$(searchkey)
            dv = m.SelectForInformasiHarga()
        End With
        m.Dispose()
        m = Nothing

        Dim d As New DRAVANIX.BussinessRules.Kelas
        Dim d1 As DataTable = d.SelectAll
        d.Dispose()
        d = Nothing
        Dim dr() As DataRow = d1.Select
        If dr.Length > 0 Then
            ' Column names are the trimmed nmkelas values, so Columns.Add throws if two classes
            ' trim to the same name.
            For i As Integer = 1 To dr.Length
                Dim nmkl As String = Trim(CType(dr(i - 1)("nmkelas"), String))
                dv.Columns.Add(nmkl, GetType(Decimal))
            Next
        End If

        Dim drr() As DataRow = dv.Select
        If drr.Length > 0 Then
            Dim ii As Integer = 1
            Dim HNAppn As Double = 0
            Dim kd As String = String.Empty
            Dim nm As String = String.Empty
            Dim mkp As Double = 0
            Dim Ppn As Double = HisConfiguration.SetVar_PPn
            Dim hna_ori As Double = 0
            Dim hna_plus As Double = 0

            While ii <= drr.Length
                kd = CType(drr(ii - 1)("kode"), String)
                HNAppn = CType(drr(ii - 1)("hna+ppn"), Double)
                ' Adds PPn as a percentage. With hna+ppn at 1000 and SetVar_PPn at 10, hna_plus is
                ' 1000 × 1.10 = 1100, and the column is overwritten with "1,100.00".
                hna_plus = HNAppn * (1.0 + HisConfiguration.SetVar_PPn / 100)
                drr(ii - 1)("hna+ppn") = Format(hna_plus, "#,##0.00")

                Dim k As New DRAVANIX.BussinessRules.Kelas
                Dim k1 As DataTable = k.SelectAll
                k.Dispose()
                k = Nothing
                Dim dmkp() As DataRow = k1.Select
                If dmkp.Length > 0 Then
                    Dim jj As Integer = 1

                    ' Applies each class's markup percent on top of hna_plus. With hna_plus at
                    ' 1100 and a markup of 20, that class column gets 1100 × 1.20 = 1320. The name
                    ' and markup are read from dr, the class rows loaded before the outer loop,
                    ' indexed by this same counter.
                    While jj <= dmkp.Length
                        Dim nmklm As String = Trim(CType(dr(jj - 1)("nmkelas"), String))
                        Dim vmkp As Double = CType(dr(jj - 1)("markup"), Double)
                        drr(ii - 1)(nmklm) = Format(hna_plus * (1.0 + vmkp / 100), "#,##0.00")
                        jj = jj + 1
                    End While
                End If
                ii = ii + 1
            End While
        End If


        ' Binds the view of the same table that was changed row by row, so the grid shows the
        ' computed prices and not the stored ones.
        gridInformasiHarga.DataSource = dv.DefaultView
        gridInformasiHarga.DataBind()

    End Sub

    ''' <summary>
    ''' Uses the command name as the search key, so each entry in listSearch filters the grid by its
    ''' own command name.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As DataListCommandEventArgs)
        UpdateViewgridInformasiHarga(e.CommandName)
    End Sub

    ''' <summary>
    ''' Fills listSearch from SelectForSearchList, and its entries then drive
    ''' HandleItemSearchCommand.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim m As New DRAVANIX.BussinessRules.inventoryItem
        Dim dv As DataTable
        With m
            dv = .SelectForSearchList
        End With
        m.Dispose()
        m = Nothing

        listSearch.DataSource = dv
        listSearch.DataBind()
    End Sub

    ''' <summary>
    ''' Recomputes each item's stock price as the quantity-weighted average of its receipt rows and
    ''' stores it with spfm_UpdateHpr. All commands share conn, which is opened once before the loop
    ''' and closed in Finally.
    ''' </summary>
    Private Sub _CountHpr()

        Dim conn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)

        Dim sqlDA As SqlDataAdapter
        Dim sqlcmd As SqlCommand

        Dim sqlstr As StringBuilder = New StringBuilder
        Dim sqlstr2 As StringBuilder = New StringBuilder
        Dim sqlstr3 As StringBuilder = New StringBuilder

        sqlcmd = New SqlCommand

        ' The builders hold only stored procedure names, and all values go in through
        ' SqlParameter.
        sqlstr.Append("spfm_GetItem")
        sqlstr2.Append("spfm_UpdateHpr")
        sqlstr3.Append("spfm_GetLastReceive")

        With sqlcmd
            .CommandText = sqlstr.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
        End With

        Dim dt As New DataTable("Item")
        sqlDA = New SqlDataAdapter(sqlcmd)

        ' The connection is opened outside the Try, so a failed open propagates to the caller.
        ' Failures inside the Try are published and then passed on to the caller.
        conn.Open()
        Try
            sqlDA.Fill(dt)


            Dim dr() As DataRow = dt.Select()

            If dr.Length > 0 Then
                Dim j As Integer
                Dim hlast As SqlTypes.SqlMoney
                Dim ctr As Integer
                Dim cDouble As Double
                Dim hDouble As Double
                Dim nDouble As Double
                Dim ndata As Double
                Dim ss As SqlTypes.SqlString

                Dim dr2() As DataRow
                Dim Gsqlcmd As SqlCommand
                Dim dta As DataTable
                Dim sqlDAa As SqlDataAdapter


                For j = 1 To dr.Length

                    ' The item code is sent as Char(10) to both the receipt query and the update.
                    ss = New SqlTypes.SqlString(ProcessNull.GetString(dr(j - 1)("kdbarang")))

                    Gsqlcmd = New SqlCommand

                    With Gsqlcmd
                        .CommandText = sqlstr3.ToString
                        .CommandType = CommandType.StoredProcedure

                        .Connection = conn
                        .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ss))
                    End With

                    dta = New DataTable("tblReceive")

                    sqlDAa = New SqlDataAdapter(Gsqlcmd)
                    sqlDAa.Fill(dta)

                    dr2 = dta.Select()
                    ctr = 1

                    ndata = 0
                    cDouble = 0
                    nDouble = 0
                    hDouble = 0

                    ' Sums quantity and quantity × price over the receipts. Rows of 10 at 100 and
                    ' 30 at 200 give nDouble 40 and hDouble 7000.
                    If dr2.Length > 0 Then
                        For ctr = 1 To dr2.Length
                            With dr2(ctr - 1)
                                ndata = ProcessNull.GetDouble(.Item("qtykc"))
                                cDouble = ProcessNull.GetDouble(.Item("hargakc"))
                                nDouble += ndata
                                hDouble += (cDouble * ndata)
                            End With

                        Next
                    End If

                    ' A zero total quantity, which includes having no receipt rows, leaves the
                    ' item's price unchanged and avoids a division by zero. Otherwise the example
                    ' gives 7000 / 40 = 175.
                    If nDouble <> 0 Then
                    hlast = New SqlTypes.SqlMoney(hDouble / nDouble)

                    Dim cmd As SqlCommand

                    cmd = New SqlCommand

                    With cmd
                        .CommandText = sqlstr2.ToString
                        .CommandType = CommandType.StoredProcedure

                        .Connection = conn

                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ss))
                        ' Money with precision 19 and scale 4, so the average is stored to four
                        ' decimal places.
                        .Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, hlast))

                        .ExecuteNonQuery()
                    End With
                    End If
                Next
            End If

        Catch ex As Exception
            ' Errors are published and then rethrown. If the loop fails partway, items already
            ' processed keep their new prices, because no transaction wraps the loop.
            ExceptionManager.Publish(ex)
            Throw
        Finally
            conn.Close()
        End Try

    End Sub

End Class
End Namespace
