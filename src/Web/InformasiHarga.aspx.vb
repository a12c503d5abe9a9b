' Builds a price listing for inventory items and recalculates each item's stock price from its
' receipts. A search key chosen in listSearch drives UpdateViewgridInformasiHarga. That method
' loads the matching items, raises each "hna+ppn" by the ppnjual percentage, and derives two
' selling prices, Tunai and Hutang, from the item's fixed price, its own markup percent or banded
' markup tables. The button handler runs _CountHpr, which writes a quantity-weighted average
' receive price back for every item through stored procedures on one shared connection. Page_Load
' checks access before any of this and fills the search list only on non-postback requests.
Imports System.Text
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common.ProcessNull


Namespace Web
Public Class InformasiHarga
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

    ''' <summary>
    ''' The access check runs on every request, postbacks included, so a failed check also stops the
    ''' button and search handlers. The message holds HTML line breaks for display.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not CBool(Me("B130")) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' On postback the method returns here, so the search list is neither reloaded nor rebound.
        If IsPostBack Then Return


        ' Within this class only UpdateViewgridInformasiHarga gives the grid a data source, so on
        ' first load only the search list is filled before the page-wide DataBind.
        _GetSearchList()
        DataBind()
    End Sub


    ''' <summary>
    ''' Recalculates the stored stock prices; the grid is not refreshed afterwards.
    ''' </summary>
    Private Sub btnCountHpr_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCountHpr.Click
        _CountHpr()
    End Sub

    ''' <summary>
    ''' The search key goes trimmed into KdBarang for SelectForInformasiHarga, and "A" is used when
    ''' no key is passed. Tunai and Hutang are added to the returned table here, so they exist only
    ''' in this table.
    ''' </summary>
    Private Sub UpdateViewgridInformasiHarga(Optional ByVal searchkey As String = "A")
        Dim dtbItem As DataTable
        Dim oItem As New inventoryItem
        Dim dtrItem() As DataRow
        Dim hpp As Double

        With oItem
            .KdBarang = Trim(searchkey)
            dtbItem = .SelectForInformasiHarga()
        End With
        oItem.Dispose()
        oItem = Nothing

        Dim i As Integer

        dtbItem.Columns.Add("Tunai", GetType(Decimal))
        dtbItem.Columns.Add("Hutang", GetType(Decimal))


        dtrItem = dtbItem.Select()

        If dtrItem.Length > 0 Then
            i = 1
            hpp = 0
            Dim kode As String = String.Empty
            Dim kodemarkupbaru As String = String.Empty
            Dim markupNilai As Double = 0
            ' Read once per search and applied as a percentage to every row.
            Dim ppnjual As Double = Convert.ToDouble(DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", DRAVANIX.Common.HisConfiguration.AppId))
            Dim hppv_Ppn As Double = 0
            Dim hargaJual As Double = 0

            Do While i <= dtrItem.Length
                kode = CStr(dtrItem(i - 1).Item("kode"))
                hpp = CDbl(dtrItem(i - 1).Item("hna+ppn"))
                ' Example: a "hna+ppn" of 100 with ppnjual 10 gives 100 * 1.10 = 110. This raised
                ' value is the base for both selling prices and also replaces the row's column as
                ' formatted text.
                hppv_Ppn = hpp * (1 + (ppnjual / 100))
                dtrItem(i - 1).Item("hna+ppn") = Format(hppv_Ppn, "#,##0.00")

                ' Each price starts at 0, so an item whose SelectOne finds no current record shows
                ' 0.00.
                hargaJual = 0
                Dim oItemBaru As New BussinessRules.inventoryItem
                With oItemBaru
                    .KdBarang = Trim(kode)

                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                        ' Precedence runs as follows: a nonzero stored Hrgjual is used as it is;
                        ' otherwise a nonzero Markup percent; otherwise the item's own markup
                        ' code; and only with an empty code, the default code from the kdmktunai
                        ' setting. Example: a base of 110 with Markup 20 gives 110 * 1.20 = 132.
                        If .Hrgjual.Value = 0 Then
                            If .Markup.Value = 0 Then

                                If Len(Trim(.Kdmarkup.Value)) = 0 Then
                                    ' GetPctMarkUpFromMasterMarkUpBatasanHarga returns 0 when no
                                    ' band matches, and the price then equals the base.
                                    hargaJual = hppv_Ppn * (1 + GetPctMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmktunai", HisConfiguration.AppId), hppv_Ppn) / 100)

                                Else
                                    kodemarkupbaru = .Kdmarkup.Value.Trim
                                    ' A price outside every band of the code gets no markup.
                                    hargaJual = hppv_Ppn

                                    Dim oMarkup As New BussinessRules.markupDt
                                    Dim dtb As DataTable
                                    Dim dtr() As DataRow

                                    With oMarkup
                                        .Kdmarkup = Trim(kodemarkupbaru)
                                        dtb = .SelectByKdMarkUp

                                        dtr = dtb.Select()
                                        If dtr.Length > 0 Then
                                            Dim idx As Integer = 1

                                            ' Every band is checked without stopping, so with
                                            ' overlapping bands the last match wins, unlike
                                            ' GetPctMarkUpFromMasterMarkUpBatasanHarga, which
                                            ' takes the first. Both bounds are exclusive: a base
                                            ' equal to min_ or max_ falls outside that band.
                                            Do While idx <= dtr.Length
                                                If hppv_Ppn > CDbl(dtr(idx - 1).Item("min_")) And hppv_Ppn < CDbl(dtr(idx - 1).Item("max_")) Then
                                                    markupNilai = hppv_Ppn * CDbl(dtr(idx - 1).Item("markup")) / 100
                                                    hargaJual = hppv_Ppn + markupNilai
                                                End If

                                                idx = idx + 1
                                            Loop
                                        End If
                                    End With
                                    oMarkup.Dispose()
                                    oMarkup = Nothing
                                End If
                            Else
                                markupNilai = .Markup.Value
                                hargaJual = hppv_Ppn * (1 + markupNilai / 100)
                            End If
                        Else
                            hargaJual = .Hrgjual.Value
                        End If
                    End If
                End With
                oItemBaru.Dispose()
                oItemBaru = Nothing
                dtrItem(i - 1).Item("Tunai") = Format(hargaJual, "#,##0.00")

                hargaJual = 0
                ' The same lookup is repeated with a fresh record for Hutang. Only the fallback
                ' for an item with no price, percent or code differs, because it uses the
                ' kdmkhutang setting; in the other three cases Tunai and Hutang come out equal.
                Dim oItemBaruHutang As New BussinessRules.inventoryItem
                With oItemBaruHutang
                    .KdBarang = Trim(kode)

                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                        If .Hrgjual.Value = 0 Then
                            If .Markup.Value = 0 Then

                                If Len(Trim(.Kdmarkup.Value)) = 0 Then
                                    ' Same band search as for Tunai, but on the code named by the
                                    ' kdmkhutang setting.
                                    hargaJual = hppv_Ppn * (1 + GetPctMarkUpFromMasterMarkUpBatasanHarga(Methods.GetSettingParameter("kdmkhutang", HisConfiguration.AppId), hppv_Ppn) / 100)

                                Else
                                    kodemarkupbaru = .Kdmarkup.Value.Trim
                                    ' A price outside every band of the code gets no markup.
                                    hargaJual = hppv_Ppn

                                    Dim oMarkup As New BussinessRules.markupDt
                                    Dim dtb As DataTable
                                    Dim dtr() As DataRow

                                    With oMarkup
                                        .Kdmarkup = Trim(kodemarkupbaru)
                                        dtb = .SelectByKdMarkUp

                                        dtr = dtb.Select()
                                        If dtr.Length > 0 Then
                                            Dim idx As Integer = 1

                                            Do While idx <= dtr.Length
                                                If hppv_Ppn > CDbl(dtr(idx - 1).Item("min_")) And hppv_Ppn < CDbl(dtr(idx - 1).Item("max_")) Then
                                                    markupNilai = hppv_Ppn * CDbl(dtr(idx - 1).Item("markup")) / 100
                                                    hargaJual = hppv_Ppn + markupNilai
                                                End If

                                                idx = idx + 1
                                            Loop
                                        End If
                                    End With
                                    oMarkup.Dispose()
                                    oMarkup = Nothing
                                End If
                            Else
                                markupNilai = .Markup.Value
                                hargaJual = hppv_Ppn * (1 + markupNilai / 100)
                            End If
                        Else
                            hargaJual = .Hrgjual.Value
                        End If
                    End If
                End With
                oItemBaruHutang.Dispose()
                oItemBaruHutang = Nothing
                dtrItem(i - 1).Item("Hutang") = Format(hargaJual, "#,##0.00")
                i = i + 1
            Loop
        End If

        ' The grid is bound to the whole table, including rows whose prices came out 0.
        gridInformasiHarga.DataSource = dtbItem.DefaultView
        gridInformasiHarga.DataBind()

    End Sub

    ''' <summary>
    ''' The command name of the clicked search list entry is used directly as the item-code search
    ''' key.
    ''' </summary>
    Public Sub HandleItemSearchCommand( _
            ByVal sender As Object, _
            ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs)

        UpdateViewgridInformasiHarga(e.CommandName)

    End Sub


    ''' <summary>
    ''' Loads the search list entries from SelectForSearchList. The business object is disposed as
    ''' soon as the table comes back.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim dtbSearchList As DataTable

        Dim oItem As New inventoryItem
        With oItem
            dtbSearchList = .SelectForSearchList()
        End With
        oItem.Dispose()
        oItem = Nothing

        listSearch.DataSource = dtbSearchList
        listSearch.DataBind()

    End Sub

    ''' <summary>
    ''' For each item from spfm_GetItem, reads its receipts through spfm_GetLastReceive and stores
    ''' the weighted average price through spfm_UpdateHpr. All three procedures run one item after
    ''' another on the single connection opened below.
    ''' </summary>
    Private Sub _CountHpr()
        Dim cnEtc As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
        Dim sqlText As New StringBuilder
        Dim sqlTextRcv As New StringBuilder
        Dim sqlTextUpdate As New StringBuilder

        With sqlText
            .Append("spfm_GetItem")
        End With

        With sqlTextUpdate
            .Append("spfm_UpdateHpr")
        End With

        With sqlTextRcv
            .Append("spfm_GetLastReceive")
        End With


        Dim cmdEtc As New SqlClient.SqlCommand
        Dim dtaEtc As SqlClient.SqlDataAdapter
        Dim dtsEtc As DataTable
        Dim dtrEtc() As DataRow

        With cmdEtc
            .CommandText = sqlText.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cnEtc
        End With

        dtsEtc = New DataTable("Item")
        dtaEtc = New SqlClient.SqlDataAdapter(cmdEtc)

        ' The connection is opened before the Try, so a failed open is not published here. Once it
        ' is open, Finally closes it whatever happens in the loop.
        cnEtc.Open()
        Try

            dtaEtc.Fill(dtsEtc)
            dtrEtc = dtsEtc.Select
            Dim i As Integer = 1

            If dtrEtc.Length > 0 Then
                Do While i <= dtrEtc.Length
                    Dim KdItem As New SqlTypes.SqlString(GetString(dtrEtc(i - 1).Item("kdbarang")))
                    Dim cmd As New SqlClient.SqlCommand
                    Dim dta As SqlClient.SqlDataAdapter

                    'Parameter
                    With cmd
                        .CommandText = sqlTextRcv.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cnEtc

                        ' The item code is sent as a 10-character char parameter, and the same
                        ' SqlString is reused for the update.
                        .Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, KdItem))

                    End With


                    Dim dtb As DataTable
                    Dim dtr() As DataRow

                    dtb = New DataTable("tblReceive")
                    dta = New SqlClient.SqlDataAdapter(cmd)
                    dta.Fill(dtb)

                    dtr = dtb.Select
                    Dim j As Integer = 1
                    ' totalqtykc accumulates the total received quantity. hargaqty
                    ' accumulates quantity times price.
                    Dim qtykc, hargakc, hargaqty, totalqtykc As Double
                    qtykc = 0
                    hargakc = 0
                    totalqtykc = 0
                    hargaqty = 0

                    ' Example: receipts of 10 at 5000 and 30 at 6000 give totalqtykc 40 and
                    ' hargaqty 230000, so the stored price is 230000 / 40 = 5750.
                    If dtr.Length > 0 Then
                        Do While j <= dtr.Length
                            Dim dtr1 As DataRow = dtr(j - 1)

                            qtykc = GetDouble(dtr1("qtykc"))
                            hargakc = GetDouble(dtr1("hargakc"))
                            totalqtykc += qtykc
                            hargaqty = hargaqty + (hargakc * qtykc)

                            j = j + 1
                        Loop
                    End If
                    ' An item with no receipts, or whose quantities add up to 0, is skipped and
                    ' keeps its stored price. This also avoids dividing by zero.
                    If totalqtykc <> 0 Then
                    Dim hargabeli As New SqlTypes.SqlMoney(hargaqty / totalqtykc)


                    Dim cmdItem As New SqlClient.SqlCommand

                    'Parameter
                    With cmdItem
                        .CommandText = sqlTextUpdate.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cnEtc


                        .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, KdItem))
                        ' Sent as money with precision 19 and scale 4; the average is computed in
                        ' Double before it becomes SqlMoney.
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, hargabeli))

                        .ExecuteNonQuery()
                    End With
                    End If
                    i = i + 1
                Loop

            End If


        Catch ex As Exception
            ' The error is published and passed on to the caller. Items updated before the
            ' failure stay updated, because no transaction wraps the loop.
            ExceptionManager.Publish(ex)
            Throw
        Finally
            cnEtc.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first band of the given code whose open range (min_, max_) contains the price and
    ''' returns that band's markup percentage. Returns 0 when the code has no rows or no band
    ''' matches. Example: with bands 0–100 at 20 and 100–500 at 15, a price of 50 gives 20, 250
    ''' gives 15, and exactly 100 gives 0.
    ''' </summary>
    Private Function GetPctMarkUpFromMasterMarkUpBatasanHarga(ByVal kdmarkup As String, ByVal hargadsrppn As Double) As Double
        Dim dtb As DataTable
        Dim pctMarkUp As Double = 0

        Dim oMarkup As New BussinessRules.markupDt
        With oMarkup
            .Kdmarkup = Trim(kdmarkup)
            dtb = .SelectByKdMarkUp()

            Dim dtr() As DataRow
            Dim max, min As Double

            dtr = dtb.Select()
            If dtr.Length > 0 Then
                Dim i As Integer = 1
                min = 0
                max = 0
                Do While i <= dtr.Length
                    min = CDbl(dtr(i - 1).Item("min_"))
                    max = CDbl(dtr(i - 1).Item("max_"))
                    If hargadsrppn > min And hargadsrppn < max Then
                        pctMarkUp = CDbl(dtr(i - 1).Item("markup"))
                        ' Stops at the first match, so with overlapping bands the earlier row in
                        ' the returned order wins.
                        Exit Do
                    End If
                    i = i + 1
                Loop
            Else
                pctMarkUp = 0
            End If
        End With
        oMarkup.Dispose()
        oMarkup = Nothing
        Return pctMarkUp
    End Function

End Class
End Namespace
