Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports DRAVANIX.BussinessRules

Namespace Web
Public Class ProsesROP
    Inherits PageBase

    ''' <summary>
    ''' Every request registers the openpo client function and then runs the permission check. On
    ''' first load the page is set to its initial state. On postbacks the reorder list is rebuilt so
    ''' that the click handlers can find the dynamically loaded grid and its rows in List.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'openpo script
        Dim sb As StringBuilder = New StringBuilder
        ' The openpo function opens the purchase order page in a new window, passing its argument
        ' as the id query value; the PO links written in btnGeneratedPO_Click call it.
        sb.Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
        sb.Append("var url = '" & Me.UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseOrder/po.aspx?id='+querystring;" & Environment.NewLine)
        sb.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}" & "<" & "/" & "script>")
        ' The check on the key keeps the block from being registered twice if this code runs more
        ' than once for a page.
        If Me.Page.IsClientScriptBlockRegistered("openpo") = False Then
            Me.Page.RegisterClientScriptBlock("openpo", sb.ToString)
        End If

        ' If the page-base lookup for this code returns False, rendering stops with an exception,
        ' before any list is built or button handler does work.
        If Not Me("221A") Then Throw New Exception("ACCESS DENIED" & "<br />" & _
           "You might not have permission to view this directory or page." & "<br />" & _
           "If you believe you should be able to view this directory or page, please contact your System Administrator.")

        If Not (IsPostBack) Then
            ' Generating POs stays disabled until btnHitungReorder_Click has filled the list.
            btnGeneratedPO.Enabled = False
            CommonFunction.SetDropDownLisToGudang(ddlGudang, False)

            ' The date is written as dd-MM-yyyy, and btnGeneratedPO_Click parses it back with the
            ' same pattern, so the two formats must stay in step.
            Me.lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
            CommonFunction.ShowPanel(pnlGrid, True)
            CommonFunction.ShowPanel(pnlMesage, False)
        Else
            _buildList()
        End If
    End Sub

    ''' <summary>
    ''' Loads one ProsesROP_ByPemakaian control into List and binds its grid to the rows from
    ''' SelectByPemakaian for the previous calendar month. Only the month is set on the business
    ''' object; the dropdown selection is not passed here.
    ''' </summary>
    Private Sub _buildList()
        Dim myReorder As New BussinessRules.ProsesROP
        Dim tbl As DataTable
        Dim _Month As Integer, _Year As Integer, _YearMonth As String
        Dim iMonth As Integer = CInt(Format(System.Date.Now, "MM"))
        ' In January the previous month is 12 of the year before; in any other month it is the
        ' current month minus one. For example, month 3 yields "03" minus one, i.e. 2, which is
        ' padded to "02" and appended after the year digits.
        If iMonth = 1 Then
            _Month = 12
            _Year = Year(System.Date.Now) - 1
        Else
            _Month = CInt(Format(System.Date.Now, "MM")) - 1
            _Year = Year(System.Date.Now)
        End If
        _YearMonth = Format(_Year, "#000") & Format(_Month, "00")
        myReorder.YearMonth = Trim(_YearMonth)
        tbl = myReorder.SelectByPemakaian()

        List.Controls.Clear()
        Dim item As ProsesROP_ByPemakaian = New ProsesROP_ByPemakaian
        ' The control must come from LoadControl so that its markup, including gridReorderPO and
        ' SectionFooterCaption, exists; a plain New instance would have no child controls.
        item = LoadControl("ProsesROP_ByPemakaian.ascx")
        List.Controls.Add(item)

        Dim dv As DataView = New DataView(tbl, "", "nmbarang", DataViewRowState.CurrentRows)
        ' A fixed ID keeps the generated child IDs the same on every postback, so posted checkbox
        ' and textbox values map back to the same rows.
        item.ID = "section" & 1
        Dim dgReorder As DataGrid = item.FindControl("gridReorderPO")
        ' The handler is attached before DataBind, so it runs for each row the bind creates.
        AddHandler dgReorder.ItemCreated, AddressOf Me.gridReorderPO_ItemCreated
        dgReorder.DataSource = tbl.DefaultView
        dgReorder.DataBind()
        Dim footerSection1 As Label = item.FindControl("SectionFooterCaption")
        footerSection1.Text = "Jumlah item barang: " & tbl.Rows.Count & " item"
    End Sub
    Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        ' Only data rows hold _chkPesan and txtPBF; header and footer rows would return Nothing
        ' from FindControl.
        If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then

            Dim chkPesan As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            Dim txtPBF As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)
            chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
            txtPBF.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
        End If
    End Sub

    Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
        ' Clearing the list and disabling generation forces a new calculation after the selection
        ' changes.
        List.Controls.Clear()
        btnGeneratedPO.Enabled = False
    End Sub

#Region "ThirdMethod-faster"
    Private Sub btnProsesROP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProsesROP.Click
        ProsesReorder()
    End Sub
    Private Sub btnHitungReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHitungReorder.Click
        _buildList()
        btnGeneratedPO.Enabled = True
    End Sub
    ''' <summary>
    ''' Collects every checked row from the grids in List and then creates one purchase order per
    ''' distinct supplier ID. Results and skipped rows are reported in lblMessage.
    ''' </summary>
    Private Sub btnGeneratedPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneratedPO.Click
        Dim i As Integer = 0
        Dim ctrPesan As Integer = 0

        Dim tbl As DataTable = createTmpTable()
        Dim strMessage As StringBuilder = New StringBuilder
        Do While i < List.Controls.Count
            Dim item As ProsesROP_ByPemakaian = CType(List.Controls(i), ProsesROP_ByPemakaian)
            Dim DgList As DataGrid = CType(item.FindControl("gridReorderPO"), DataGrid)

            Dim cbPesan As CheckBox
            Dim txtQtyPesan As TextBox
            Dim lblSatuanBsr As Label
            Dim lblFaktor As Label
            Dim txtPBF As TextBox
            Dim row As DataRow

            For Each dgItem As DataGridItem In DgList.Items
                cbPesan = CType(dgItem.FindControl("_chkPesan"), CheckBox)
                txtQtyPesan = CType(dgItem.FindControl("txtQtyPesan"), TextBox)
                lblSatuanBsr = CType(dgItem.FindControl("_lblSatuanBsr"), Label)
                lblFaktor = CType(dgItem.FindControl("_lblFaktor"), Label)
                txtPBF = CType(dgItem.FindControl("txtPBF"), TextBox)

                If cbPesan.Checked = True Then
                    ' A checked row is skipped when the quantity is not numeric or when the
                    ' supplier text holds no bracketed ID (see GetSupplierID); the item key is
                    ' then named in the message.
                    If Not IsNumeric(txtQtyPesan.Text) Or GetSupplierID(txtPBF.Text) = "" Then
                        strMessage.Append("Item " & CStr(DgList.DataKeys(dgItem.ItemIndex)) & " skipped: invalid order quantity or supplier.<br />")
                    Else
                    ctrPesan = ctrPesan + 1

                    row = tbl.NewRow
                    row("kodeBrg") = CStr(DgList.DataKeys(dgItem.ItemIndex))
                    row("qtyPesan") = CDbl(txtQtyPesan.Text)
                    row("satuanBsr") = lblSatuanBsr.Text
                    row("faktor") = CDbl(lblFaktor.Text)
                    row("pbf") = GetSupplierID(txtPBF.Text)
                    tbl.Rows.Add(row)
                    End If

                End If
            Next
            i = i + 1
        Loop

        If tbl.Rows.Count > 0 Then
            Dim ctrRec As Integer = 0
            Dim oldPbf As String = ""
            Dim dvTbl As DataView = tbl.DefaultView
            ' Sorting by pbf makes all rows for one supplier consecutive, so each pass of the
            ' outer loop handles exactly one supplier.
            dvTbl.Sort = "pbf ASC"
            While ctrRec < dvTbl.Count
                oldPbf = CStr(dvTbl(ctrRec).Item("pbf"))

                Dim tblNew As DataTable = createTmpTable()

                ' Copies consecutive rows while pbf stays equal. On a change, or at the end,
                ' ctrRec steps back one so that the increment after the PO is created lands on the
                ' first row of the next group. For example, with pbf values A, A, B the first pass
                ' copies rows 0 and 1, stops at 2 with ctrRec = 1, and then moves on to 2.
                While True
                    If ctrRec < dvTbl.Count Then
                        If Not oldPbf = CStr(dvTbl(ctrRec).Item("pbf")) Then
                            ctrRec = ctrRec - 1
                            Exit While
                        End If
                    Else
                        ctrRec = ctrRec - 1
                        Exit While
                    End If

                    Dim rowNew As DataRow = tblNew.NewRow
                    rowNew("kodeBrg") = CStr(dvTbl(ctrRec).Item("kodeBrg"))
                    rowNew("qtyPesan") = CDbl(dvTbl(ctrRec).Item("qtyPesan"))
                    rowNew("satuanBsr") = CStr(dvTbl(ctrRec).Item("satuanBsr"))
                    rowNew("faktor") = CDbl(dvTbl(ctrRec).Item("faktor"))
                    rowNew("pbf") = CStr(dvTbl(ctrRec).Item("pbf"))
                    tblNew.Rows.Add(rowNew)

                    ctrRec += 1
                End While

                If tblNew.Rows.Count > 0 Then

                    ' The same item may have been checked in more than one grid row, so quantities
                    ' are merged per item before the PO is inserted.
                    Dim tblSum As DataTable = SumByKodeBrg(tblNew)
                    '-----------------------------CREATE NEW PO---------------------------------------------

                    Dim poInstance As reorderPO = New reorderPO

                    ' Insert receives the summed rows, the page date parsed from lblTgl, and the
                    ' user. A False result is reported with the exception held by the business
                    ' object, and the loop continues with the next supplier.
                    If Not poInstance.Insert(tblSum, CommonFunction.CDate(Me.lblTgl.Text, "dd-MM-yyyy"), Me.LoggedOnUserID) Then
                        'Exception from Business Rule
                        strMessage.AppendFormat("Update statement failed<br />")
                        strMessage.Append("<br />")
                        strMessage.Append("Exception reported by the function: <br />" + poInstance.Exception.ToString + "<br /><br />")
                    Else
                        strMessage.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Update statement succeed. SupplierID: <b>{0}</b> New PO number just created: <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", oldPbf, poInstance.NewPONumber)
                    End If
                End If
                ctrRec += 1
            End While

            lblMessage.Text = strMessage.ToString
            CommonFunction.ShowPanel(pnlGrid, False)
            CommonFunction.ShowPanel(pnlMesage, True)
        ElseIf strMessage.Length > 0 Then
            lblMessage.Text = strMessage.ToString
            CommonFunction.ShowPanel(pnlGrid, False)
            CommonFunction.ShowPanel(pnlMesage, True)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Merges rows with the same kodeBrg into one, summing qtyPesan. For example, rows of 5 and 3
    ''' for one item become a single row with 8. The grouping uses the same step-back loop as
    ''' btnGeneratedPO_Click.
    ''' </summary>
    Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
        Dim newTbl As DataTable = createTmpTable()
        If Not tbl.Rows.Count > 0 Then Return newTbl

        Dim ctr As Integer = 0
        Dim oldKodeBrg As String
        Dim summary As Double = 0
        Dim dvTbl As DataView = tbl.DefaultView

        dvTbl.Sort = "kodebrg ASC"

        While ctr < (dvTbl.Count)
            oldKodeBrg = CStr(dvTbl(ctr).Item("kodeBrg"))
            summary = 0

            While True
                If ctr < (dvTbl.Count) Then
                    If Not oldKodeBrg = CStr(dvTbl(ctr).Item("kodeBrg")) Then
                        ctr -= 1
                        Exit While
                    End If
                Else
                    ctr -= 1
                    Exit While
                End If

                summary += CType(dvTbl(ctr).Item("qtyPesan"), Double)

                ctr += 1
            End While

            ' After the inner loop, ctr points at the last row of the group, so satuanBsr, faktor
            ' and pbf are taken from that row.
            Dim row As DataRow = newTbl.NewRow
            row("kodeBrg") = CStr(dvTbl(ctr).Item("kodeBrg"))
            row("qtyPesan") = summary
            row("satuanBsr") = CStr(dvTbl(ctr).Item("satuanBsr"))
            row("faktor") = CDbl(dvTbl(ctr).Item("faktor"))
            row("pbf") = CStr(dvTbl(ctr).Item("pbf"))
            newTbl.Rows.Add(row)

            ctr += 1
        End While

        Return newTbl
    End Function
    ''' <summary>
    ''' Defines the one schema used for the collected rows, the per-supplier groups and the summed
    ''' result. Code elsewhere copies columns by these names, so renaming a column here means
    ''' changing those copies too.
    ''' </summary>
    Private Function createTmpTable() As DataTable
        Dim tbl As DataTable = New DataTable
        With tbl
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("qtyPesan", Type.GetType("System.Double"))
            .Columns.Add("satuanBsr", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("pbf", Type.GetType("System.String"))
        End With

        Return tbl
    End Function
    ''' <summary>
    ''' Returns the text between the first "[" and the following bracket. For example, "Name [S01]"
    ''' splits into "Name ", "S01" and "", giving "S01". Text without a bracket yields a single
    ''' piece and returns "".
    ''' </summary>
    Private Function GetSupplierID(ByVal [string] As String) As String
        Dim s As String = Trim([string])
        Dim splitter() As Char = {"["c, "]"c}
        Dim str() As String = s.Split(splitter)
        If str.Length < 2 Then Return ""
        Return str(1)
    End Function
    ''' <summary>
    ''' Puts the page back into the same state as a first load, so a new calculation can start.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        If Not List.Controls Is Nothing Then List.Controls.Clear()
        btnGeneratedPO.Enabled = False
        CommonFunction.SetDropDownLisToGudang(ddlGudang, False)

        lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
        CommonFunction.ShowPanel(pnlGrid, True)
        CommonFunction.ShowPanel(pnlMesage, False)
    End Sub

    ''' <summary>
    ''' Runs the reorder calculation on the business object for the selected dropdown value and the
    ''' previous month. It also passes the number of days in that month, the time of the update and
    ''' the user. Only a failure is shown to the user; on success the page is left unchanged.
    ''' </summary>
    Private Sub ProsesReorder()
        Dim myReorder As New BussinessRules.ProsesROP
        Dim selectedID As String = Trim(ddlGudang.SelectedItem.Value)
        myReorder.Kdgudang = selectedID
        Dim _Month As Integer, _Year As Integer, _YearMonth As String
        Dim iMonth As Integer
        iMonth = CInt(Format(System.Date.Now, "MM"))
        If iMonth = 1 Then
            _Month = 12 : _Year = Year(System.Date.Now) - 1
        Else
            _Month = CInt(Format(System.Date.Now, "MM")) - 1 : _Year = Year(System.Date.Now)
        End If
        _YearMonth = Format(_Year, "#000") & Format(_Month, "00")
        myReorder.YearMonth = Trim(_YearMonth)
        myReorder.DayLength = CommonFunction.DayLengthInMonth(_YearMonth)

        myReorder.Lupdate = Date.Now
        myReorder.Updater = Trim(LoggedOnUserID)

        If myReorder.SelectByMonthYear() = False Then
            lblMessage.Text = "Reorder calculation failed.<br />"
            CommonFunction.ShowPanel(pnlGrid, False)
            CommonFunction.ShowPanel(pnlMesage, True)
        End If
    End Sub
End Class
End Namespace
