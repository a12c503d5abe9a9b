' Copies open purchase-order lines into a pharmacy goods receipt and supports the rest of the
' receipt page. UpdateViewGridSalinPesanan loads the supplier's order lines for the chosen
' currency and receiver into gridSalinPesanan and caches that view in session, and ItemCreated
' attaches client scripts to each row as it is bound. SalinPesanan then reads every ticked row,
' validates it, and works out the pre-tax price and two stacked discounts into a table built by
' createTmpTable. Only then does it call _save and insert the lines with InsertSalinPesanan. Both
' grids re-sort from session-cached views using one shared sort state, and the remaining helpers
' check duplicate batches, lock the page for posted receipts, and open the printed receipt.
Option Strict On
Option Explicit On

#Region " Imports "
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common
Imports System.Text

Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports DRAVANIX.Web.UI
Imports CrystalDecisions.CrystalReports.Engine 'di Import saat install CR 11
Imports CrystalDecisions.Shared 'di Import saat install CR 11.5.1
#End Region

#Region " Class Code Begin Here "
Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
Partial Public Class penerimaanBarang
    Inherits PageBase

#Region " Controls "
#End Region

#Region " Sub Routines "
    ''' <summary>
    ''' Rejects a duplicate line for the same item and batch on the current receipt. With no receipt
    ''' number there is nothing to compare against, so the check is skipped. One existing matching
    ''' row is allowed only if it is a bonus line, and two or more matches are always rejected.
    ''' </summary>
    Private Sub _CekNobatch(ByVal counter As String, ByVal kdBarang As String, ByVal noBatch As String)
        If Len(Trim(txtNoPenerimaan.Text)) = 0 Then Exit Sub
        Dim dtAll As DataTable
        Dim dtx As DataRow()
        Dim lbl As Integer
        ' cek kd.barang, no batch
        Dim objPenerimaanHt As New penerimaanDT
        With objPenerimaanHt
            .Noterima = Trim(txtNoPenerimaan.Text)
            .Counter = New SqlGuid(Trim(counter))
            .Kdbarang = Trim(kdBarang)
            .Nobatch = Trim(noBatch)
            dtAll = .SelectByKdBarangNoBatch
        End With
        objPenerimaanHt.Dispose()
        objPenerimaanHt = Nothing

        ' A call to Select() with no filter returns every row, so dtx.Length is simply the number
        ' of matches. For example, one bonus row passes, one non-bonus row throws, and two rows of
        ' any kind throw.
        dtx = (dtAll.Select)
        If dtx.Length > 0 Then
            If dtx.Length < 2 Then
                For lbl = 1 To dtx.Length
                    If CType(dtx(lbl - 1)("bonus"), Boolean) = False Then
                        Throw New Exception("Anda telah memasukkan Item dengan No. Batch dan Kode Item yang sama untuk No. Penerimaan ini!")
                    End If
                Next
            Else
                Throw New Exception("Anda telah memasukkan Item dengan No. Batch dan Kode Item yang sama untuk No. Penerimaan ini!")
            End If

        End If


    End Sub
    ''' <summary>
    ''' Works like _CekNobatch, except that the expiry text is part of the match. The receipt
    ''' number, item code, batch and expiry are the only values passed to the query.
    ''' </summary>
    Private Sub _CekNobatchExpired(ByVal counter As String, ByVal kdBarang As String, ByVal noBatch As String, ByVal expired As String)
        If Len(Trim(txtNoPenerimaan.Text)) = 0 Then Exit Sub
        Dim dtAll As DataTable
        Dim dtx As DataRow()
        Dim lbl As Integer
        ' cek kd.barang, no batch, expired
        Dim objPenerimaanHt As New penerimaanDT
        With objPenerimaanHt
            .Noterima = Trim(txtNoPenerimaan.Text)
            .Kdbarang = Trim(kdBarang)
            .Nobatch = Trim(noBatch)
            .Expired = Trim(expired)
            dtAll = .SelectByKdBarangNoBatchExpired
        End With
        objPenerimaanHt.Dispose()
        objPenerimaanHt = Nothing

        dtx = (dtAll.Select)
        If dtx.Length > 0 Then
            If dtx.Length < 2 Then
                For lbl = 1 To dtx.Length
                    If CType(dtx(lbl - 1)("bonus"), Boolean) = False Then
                        Throw New Exception("Anda telah memasukkan Item dengan No. Batch, Expired, dan Kode Item yang sama untuk No. Penerimaan ini!")
                    End If
                Next
            Else
                Throw New Exception("Anda telah memasukkan Item dengan No. Batch, Expired, dan Kode Item yang sama untuk No. Penerimaan ini!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same duplicate test as _CekNobatchExpired, but it also passes the given counter as
    ''' CounterTerima to the query. The same one-bonus-row allowance applies.
    ''' </summary>
    Private Sub _CekNobatchExpiredWithCounter(ByVal counter As String, ByVal kdBarang As String, ByVal noBatch As String, ByVal expired As String)
        If Len(Trim(txtNoPenerimaan.Text)) = 0 Then Exit Sub
        Dim dtAll As DataTable
        Dim dtx As DataRow()
        Dim lbl As Integer
        ' cek kd.barang, no batch, expired
        Dim objPenerimaanHt As New penerimaanDT
        With objPenerimaanHt
            .Noterima = Trim(txtNoPenerimaan.Text)
            .CounterTerima = New SqlGuid(Trim(counter))
            .Kdbarang = Trim(kdBarang)
            .Nobatch = Trim(noBatch)
            .Expired = Trim(expired)
            dtAll = .SelectByKdBarangNoBatchExpiredWithCounter
        End With
        objPenerimaanHt.Dispose()
        objPenerimaanHt = Nothing

        dtx = (dtAll.Select)
        If dtx.Length > 0 Then
            If dtx.Length < 2 Then
                For lbl = 1 To dtx.Length
                    If CType(dtx(lbl - 1)("bonus"), Boolean) = False Then
                        Throw New Exception("Anda telah memasukkan Item dengan No. Batch, Expired, dan Kode Item yang sama untuk No. Penerimaan ini!")
                    End If
                Next
            Else
                Throw New Exception("Anda telah memasukkan Item dengan No. Batch, Expired, dan Kode Item yang sama untuk No. Penerimaan ini!")
            End If
        End If
    End Sub


#End Region

#Region "Event GRID"

    Private Sub gridSalinPesanan_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinPesanan.ItemCreated
        Dim _chkPesan As CheckBox
        Dim tbQty As TextBox
        Dim tbQtyCek As TextBox
        Dim lblSatuan As Label

        Dim drwv As DataRowView
        Dim _qtysisa As String


        ' Header, footer and pager rows carry no data, so only data rows get scripts.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            _chkPesan = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            tbQty = CType(e.Item.FindControl("txtQtySisa"), TextBox)
            tbQtyCek = CType(e.Item.FindControl("txtQtySisaCek"), TextBox)
            lblSatuan = CType(e.Item.FindControl("_lblSatuanKc"), Label)

            drwv = CType(e.Item.DataItem, DataRowView)
            ' DataItem is set only while DataBind runs. When controls are rebuilt on a postback it
            ' is Nothing, and the scripts added earlier are already part of the rendered markup.
            If drwv Is Nothing Then Exit Sub

            ' Column index 8 of the bound row is converted to Double and back to text with the
            ' current culture's number format. That text is embedded as the second argument of
            ' validasiQty. A DBNull in that column would make CDbl throw.
            _qtysisa = CStr(CDbl(drwv.Row(8)))


            _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")

            tbQty.Attributes.Add("OnChange", "javascript:validasiQty(this,'" & _qtysisa & "');")
        End If
    End Sub

    ''' <summary>
    ''' Builds the in-memory line table that SalinPesanan fills by column name and hands to
    ''' InsertSalinPesanan. Because the parameter is ByRef, the caller's variable is replaced with a
    ''' new, empty 26-column table. The expired column is text and holds either a formatted date or
    ''' an empty string.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("noterima", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("kurs", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("qtyterima", Type.GetType("System.Double"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("harga", Type.GetType("System.Double"))
            .Columns.Add("diskonpc", Type.GetType("System.Double"))
            .Columns.Add("diskonrp", Type.GetType("System.Double"))
            .Columns.Add("diskonpc2", Type.GetType("System.Double"))
            .Columns.Add("diskonrp2", Type.GetType("System.Double"))
            .Columns.Add("nobatch", Type.GetType("System.String"))
            .Columns.Add("expired", Type.GetType("System.String"))
            .Columns.Add("posting", Type.GetType("System.Boolean"))
            .Columns.Add("lebih", Type.GetType("System.Double"))
            .Columns.Add("nopesan", Type.GetType("System.String"))
            .Columns.Add("bonus", Type.GetType("System.Boolean"))
            .Columns.Add("nokirim", Type.GetType("System.String"))
            .Columns.Add("kdsupplier", Type.GetType("System.String"))
            .Columns.Add("tgterima", Type.GetType("System.DateTime"))
            .Columns.Add("catatan", Type.GetType("System.String"))
            .Columns.Add("penerima", Type.GetType("System.String"))
            .Columns.Add("kdgudang", Type.GetType("System.String"))
            .Columns.Add("kdlokasi", Type.GetType("System.String"))
            .Columns.Add("harga2", Type.GetType("System.Double"))
        End With
    End Sub

    Private Sub UpdateViewGridSalinPesanan()
        Dim objPesanan As New pesananDT
        Dim dt As DataTable
        Dim kurs, kdPenerima As String

        With objPesanan
            .KdSupplier = Trim(txtKodeSupplier.Text)
        End With

        ' SelectedItem is Nothing when a dropdown has no items, so both dropdowns need a selection
        ' before this runs.
        kurs = ddlMataUang.SelectedItem.Value.Trim
        kdPenerima = ddlPenerima.SelectedItem.Value.Trim

        dt = objPesanan.SelectForSalinPesananByCurrPesan(kurs, kdPenerima)
        objPesanan.Dispose()
        objPesanan = Nothing

        gridSalinPesanan.DataSource = dt.DefaultView
        gridSalinPesanan.DataBind()
        ' The view is cached so that BindDataGrid can re-sort it under "SP" on later postbacks
        ' without querying again.
        Session("DictatedDVSP") = dt.DefaultView
    End Sub

    ''' <summary>
    ''' Turns the ticked order lines into receipt lines. Every row is checked before any panel
    ''' changes or any save, so one bad row aborts the whole copy. CType from text to Double throws
    ''' on a blank or non-numeric box, which covers quantity, price, discounts, factor and rate.
    ''' </summary>
    Private Sub SalinPesanan()
        Dim dt As DataTable = Nothing
        Dim iRow As DataGridItem
        Dim sbCounter As System.Text.StringBuilder
        Dim objPenerimaan As penerimaanDT
        Dim iCount As Integer

        iCount = 0
        sbCounter = New StringBuilder
        createTmpTable(dt)

        For Each iRow In gridSalinPesanan.Items
            Dim _chkPesan As CheckBox = CType(iRow.FindControl("_chkPesan"), CheckBox)
            Dim _chkInclPPn As CheckBox = CType(iRow.FindControl("_chkInclPPn"), CheckBox)
            Dim _lblCounter As Label = CType(iRow.FindControl("_lblCounter"), Label)
            Dim _lblNoPesan As Label = CType(iRow.FindControl("_lblNoPesan"), Label)
            Dim _lblKdBarang As Label = CType(iRow.FindControl("_lblKdBarang"), Label)
            Dim _txtQtySisa As TextBox = CType(iRow.FindControl("txtQtySisa"), TextBox)
            Dim _lblSatuan As Label = CType(iRow.FindControl("_lblSatuan"), Label)
            Dim _txtHarga As TextBox = CType(iRow.FindControl("_txtHarga"), TextBox)
            Dim _txtDiskonPc As TextBox = CType(iRow.FindControl("_txtDiskonPc"), TextBox)
            Dim _txtDiskonPc2 As TextBox = CType(iRow.FindControl("_txtDiskonPc2"), TextBox)
            Dim _lblFaktor As Label = CType(iRow.FindControl("_lblFaktor"), Label)
            Dim _chkBonus As CheckBox = CType(iRow.FindControl("_chkBonus"), CheckBox)
            Dim _txtNoBatch As TextBox = CType(iRow.FindControl("_txtNoBatch"), TextBox)
            Dim _txtExpired As TextBox = CType(iRow.FindControl("_txtExpired"), TextBox)
            Dim _lblMataUang As Label = CType(iRow.FindControl("_lblMataUang"), Label)
            Dim _lblKurs As Label = CType(iRow.FindControl("_lblKurs"), Label)
            Dim _diskonPc, _diskonPc2, _diskonRp, _diskonRp2, _qtyCek, _harga As Double
            Dim _kurs As Double

            If _chkPesan.Checked = True Then
                iCount += 1
                Dim dr As DataRow = dt.NewRow()

                dr("noterima") = Trim(txtNoPenerimaan.Text)
                dr("counter") = Trim(_lblCounter.Text)
                dr("kdbarang") = Trim(_lblKdBarang.Text)
                dr("kurs") = CType(Trim(_lblKurs.Text), Double)
                dr("satuan") = Trim(_lblSatuan.Text)
                ' Zero and negative quantities are rejected here. Any throw inside the loop happens before
                ' anything is saved, so a bad line leaves the receipt unchanged.
                If CType(Trim(_txtQtySisa.Text), Double) <= 0 Then
                    Throw New Exception("Qty Terima harus lebih dari 0 !")
                End If

                dr("faktor") = CType(Trim(_lblFaktor.Text), Double)
                _qtyCek = CType(Trim(_txtQtySisa.Text), Double)
                _harga = CType(Trim(_txtHarga.Text), Double)

                _diskonPc = CType(Trim(_txtDiskonPc.Text), Double)
                _diskonPc2 = CType(Trim(_txtDiskonPc2.Text), Double)
                _diskonRp = 0
                _diskonRp2 = 0

                _kurs = CType(Trim(_lblKurs.Text), Double)

                ' On a bonus line the price and both discount percentages must not be above zero.
                ' The test uses > 0, so zero or negative values pass.
                If _chkBonus.Checked = True Then
                    If _diskonPc > 0 Or _diskonPc2 > 0 Or _harga > 0 Then
                        Throw New Exception("Harga / Diskon1 / Diskon2 tidak boleh diisi lebih dari 0 untuk barang bonus !")
                    End If
                End If

                ' Strips a 10% tax from a tax-inclusive price before discounts are applied. For
                ' example, 11000 becomes 10000.
                If _chkInclPPn.Checked = True Then _harga = _harga / 1.1

                ' The discounts are computed on the pre-rate price. For example, price 10000, qty
                ' 5 and 10% give a first discount of 5000. A second discount of 5% is taken from
                ' what remains, (50000 - 5000) * 5 / 100 = 2250.
                _diskonRp = (_harga * _qtyCek) * _diskonPc / 100
                _diskonRp2 = ((_harga * _qtyCek) - ((_harga * _qtyCek) * _diskonPc / 100)) * _diskonPc2 / 100


                dr("qtyterima") = _qtyCek
                ' harga holds the price multiplied by the line's exchange rate, while harga2 keeps
                ' the unconverted pre-tax price. With a rate of 1 the two are equal.
                dr("harga") = _harga * _kurs
                dr("diskonpc") = _diskonPc
                dr("diskonrp") = _diskonRp
                dr("diskonpc2") = _diskonPc2
                dr("diskonrp2") = _diskonRp2
                dr("nobatch") = Trim(_txtNoBatch.Text)

                ' A non-empty expiry must pass CekDate and is stored after parsing it as
                ' dd-MM-yyyy. An empty expiry is stored as an empty string.
                If Len(Trim(_txtExpired.Text)) > 0 Then
                    CommonFunction.CekDate(Trim(_txtExpired.Text))
                    dr("expired") = (CommonFunction.DStr(CommonFunction.CDate(Trim(_txtExpired.Text), "dd-MM-yyyy")))
                Else
                    dr("expired") = (String.Empty)
                End If

                ' This runs on the raw expiry text for every ticked line, including lines left
                ' blank.
                CommonFunction.cekExpired(Trim(_lblKdBarang.Text), Trim(_txtExpired.Text))

                dr("posting") = (False)
                dr("lebih") = (CDbl(0))
                dr("nopesan") = (Trim(_lblNoPesan.Text))
                dr("bonus") = _chkBonus.Checked
                dr("nokirim") = (Trim(txtNoKirim.Text))
                dr("kdsupplier") = (Trim(txtKodeSupplier.Text))
                dr("tgterima") = (CommonFunction.CDate(txtTglTerima.Text, "dd-MM-yyyy"))
                dr("catatan") = (Trim(txtcatatan.Text))
                dr("penerima") = (Trim(ddlPenerima.SelectedItem.Value))
                dr("kdgudang") = (Trim(txtGudang.Text))
                dr("kdlokasi") = (Trim(ddlLokasi.SelectedItem.Value))
                dr("harga2") = (_harga)

                dt.Rows.Add(dr)
            End If
        Next
        ' With no row ticked, nothing is saved and the page stays as it was.
        If iCount = 0 Then
            Throw New Exception("Anda belum memilih faktur yang akan dibayar !")
        End If

        ' The panels are switched back to the receipt header view only after all rows have been
        ' validated.
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)

        CommonFunction.ShowPanel(PanelSalinPesanan, False)

        ' _save runs before InsertSalinPesanan, which receives the receipt date, the logged-on
        ' user and the receipt number together with the built table.
        _save(False, False, False)
        objPenerimaan = New penerimaanDT
        objPenerimaan.InsertSalinPesanan(dt, CommonFunction.CDate(txtTglTerima.Text, "dd-MM-yyyy"), LoggedOnUserID, Trim(txtNoPenerimaan.Text))
        objPenerimaan.Dispose()
        objPenerimaan = Nothing

        ' Rebinds the receipt grid so the copied lines appear.
        UpdateViewGridPenerimaan()
    End Sub

    ''' <summary>
    ''' Puts the page into read-only mode. It disables adding rows and copying orders, hides the
    ''' first two receipt-grid columns and the approve, save and delete buttons, and shows the
    ''' posting panel.
    ''' </summary>
    Private Sub TutupSementara()
        Penerimaan_btnAddNewRow.Enabled = False
        gridPenerimaan.Columns(0).Visible = False
        gridPenerimaan.Columns(1).Visible = False

        CommonFunction.ShowPanel(pnlposting, True)

        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With

        btnSalinPesanan.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns the header's Posting flag when a header exists for the entered receipt number. When
    ''' no header is found it returns False.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim bolPosting As Boolean = False
        Dim objPenerimaanHd As New PenerimaanHD

        With objPenerimaanHd
            .Noterima = txtNoPenerimaan.Text.Trim

            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > (0) Then
                bolPosting = .Posting.Value
            End If
        End With
        objPenerimaanHd.Dispose()
        objPenerimaanHd = Nothing

        Return bolPosting
    End Function

    ''' <summary>
    ''' A session-backed flag where False is stored by removing the key. A missing key converts to
    ''' False, and the Catch also returns False when the stored value cannot be converted.
    ''' </summary>
    Private Property fBonus() As Boolean
        Get
            Try
                Return CType(Session("pb:bonus"), Boolean)
            Catch
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)
            If Value = False Then
                Session.Remove("pb:bonus")
            Else
                Session("pb:bonus") = Value
            End If
        End Set
    End Property
#End Region

#Region "SORTING GRID"
    Private Sub gridPenerimaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPenerimaan.SortCommand
        Dim sortExp As String
        Dim sortDir As String

        ' Both grids read and write the same SortExp and SortDir keys. Sorting one grid by a
        ' column that has the same name as the other grid's last sort column therefore continues
        ' that grid's toggle.
        sortExp = CType(Session("SortExp"), String)
        sortDir = CType(Session("SortDir"), String)

        ' A new column always starts ascending, and clicking the same column again flips the
        ' direction. For example, clicking kdbarang twice gives "kdbarang asc" and then "kdbarang
        ' desc".
        If Not sortExp = e.SortExpression Then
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

        BindDataGrid(sortExp & " " & sortDir, "PN")

    End Sub

    ''' <summary>
    ''' Re-sorts the view cached in session and rebinds the chosen grid, so the rows come from the
    ''' cache rather than a new query. "PN" uses DictatedDV and "SP" uses DictatedDVSP, and any
    ''' other code does nothing. If the cached view is gone from session, dv is Nothing and setting
    ''' Sort throws.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        ': Untuk menangani kasus sorting datagrid ketika di dalam datagrid terdapat hyperlink atau dropdown list
        If grid = "PN" Then
            Dim dv As DataView
            dv = CType(Session("DictatedDV"), DataView)
            ' Both sort handlers always pass a non-empty "column direction" string, so this branch
            ' is taken whenever they call.
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If
            gridPenerimaan.DataSource = dv

            gridPenerimaan.DataBind()

        ElseIf grid = "SP" Then
            Dim dv As DataView
            dv = CType(Session("DictatedDVSP"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDVSP") = dv
            End If
            gridSalinPesanan.DataSource = dv

            gridSalinPesanan.DataBind()
        End If
    End Sub

    Private Sub gridSalinPesanan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridSalinPesanan.SortCommand
        Dim sortExp As String
        Dim sortDir As String

        sortExp = CType(Session("SortExp"), String)
        sortDir = CType(Session("SortDir"), String)

        If Not sortExp = e.SortExpression Then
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

        BindDataGrid(sortExp & " " & sortDir, "SP")
    End Sub


    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Dim myReport As DRAVANIX.Common.BussinessRules.MyReport
        ' Only the receipt printout option is handled, and any other selection does nothing.
        Select Case rdbCetakan.SelectedValue
            Case "ctkPenerimaan"
                myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    ' menentukan report code
                    .ReportCode = "89014"

                    ' menambahkan parameter untuk Where clause
                    .AddParameters(Me.txtNoPenerimaan.Text.Trim, False)

                    ' The preview output is written straight into the response, using the
                    ' request's host name and the receipt number as the report's only parameter.
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                ' The report is disposed through its BRInteractionBase type once the preview has
                ' been written.
                CType(myReport, DRAVANIX.BussinessRules.BRInteractionBase).Dispose()
                myReport = Nothing
        End Select
    End Sub
#End Region
End Class
End Namespace
#End Region
