Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Internal requests, distribution and stock: the request, its approval and control, the
''' request note, the distribution, the outpatient usage, the initial stock and the adjustment, driven
''' over HTTP on the running program with the warehouses and items of the stand-in's data (section
''' "internal requests, distribution and stock"). A posting is read
''' back from the page.
''' </summary>
Public Class StockTests
    ''' <summary>
    ''' Page paths of the area; the menu test checks that each one is linked.
    ''' </summary>
    Private Const Request As String = "/Web/Permintaan/PermintaanBarang.aspx"
    Private Const Distribution As String = "/Web/secure/transaksi/Farmasi/DistribusiBarang/Distribusi.aspx"
    Private Const InitialStock As String = "/Web/secure/transaksi/Farmasi/Stock/Inisialisasi/inisialisasi.aspx"
    Private Const Adjustment As String = "/Web/secure/transaksi/Farmasi/Stock/Penyesuaian/Penyesuaian.aspx"

    ''' <summary>The grid rows (ctlNN) whose request number is noMinta.</summary>
    Private Shared Function RowsOf(ByVal page As WebPage, ByVal noMinta As String) As List(Of String)
        ' Collects the ctlNN names of the grid rows whose request-number label equals noMinta, in
        ' page order. They are joined back into field names such as
        ' gridPermintaan$ctl02$_chkApproval to tick a row.
        Dim rows As New List(Of String)
        For Each m As Match In Regex.Matches(page.Html, "gridPermintaan\$(ctl\d+)\$_lblNoMinta[^>]*>" & noMinta & "<")
            rows.Add(m.Groups(1).Value)
        Next
        Return rows
    End Function

    ''' <summary>A request of warehouse G13 (location given) with lines (item, quantity), saved line by line.</summary>
    Private Shared Function NewRequest(ByVal lokasi As String, ByVal note As String, ByVal ParamArray lines() As String) As WebPage
        ' Warehouse G13 is posted before any line, so every line belongs to a request of that
        ' warehouse.
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Request)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G13")
        ' lines holds item and quantity pairs, and stepping by two visits each pair: four values
        ' give i = 0 and 2. An odd trailing value is ignored, and no values add no line.
        For i As Integer = 0 To lines.Length - 2 Step 2
            page.Submit("__EVENTTARGET", "gridPermintaan$ctl00$lbtnAddNewRow")
            page.Submit("__EVENTTARGET", "txtKodeItem", "txtKodeItem", lines(i))
            ' The location and note are posted with every line, together with the quantity and the
            ' save button, after the item-code postback has let the page look the item up.
            page.Submit("ddlLokasi", lokasi, "txtKeterangan", note, "txtKuantitas", lines(i + 1), "btnAddNewRow", "Simpan Item")
        Next
        Return page
    End Function

    <Fact>
    Public Sub EveryPageOfTheAreaOpensFromTheMenu()
        Dim page As WebPage = WebPage.LogIn()
        For Each url As String In New String() {Request, "/Web/ApprovalPermintaanBarang.aspx", "/Web/kontrolPermintaan2.aspx", "/Web/KontrolPermintaan.aspx", Distribution, InitialStock, Adjustment}
            ' Each path is cut to what follows /Web/secure/ or /Web/. The secure prefix is removed
            ' first so that secure pages do not keep secure/. The link must sit under
            ' /Web/secure/, with ../ allowed: /Web/ApprovalPermintaanBarang.aspx matches
            ' href="/Web/secure/../ApprovalPermintaanBarang.aspx".
            Assert.Matches("href=""/Web/secure/(\.\./)?" & Regex.Escape(url.Replace("/Web/secure/", "").Replace("/Web/", "")) & """", page.Html)
        Next
        page.Open("/Web/kontrolPermintaan2.aspx")
        Assert.Contains("Kontrol Permintaan Barang", page.Html)
    End Sub

    <Fact>
    Public Sub RequestOfTwoItemsIsSavedPostedAndUnposted()
        Dim page As WebPage = NewRequest("L01", "UNTUK STOK BANGSAL", "I13OBAT1", "10", "I13OBAT2", "20")
        ' Saving the first line gives the request its number, which starts with PR.
        Dim noMinta As String = page.Field("txtNoBukti")
        Assert.StartsWith("PR", noMinta)
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.Contains("SUDAH DIPOSTING", page.Html)
        ' The print image button leaves the address of report 89021, with the number in %27
        ' quotes.
        page.Submit("btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("PrintPreview.aspx?rpt=89021&par=%27" & noMinta & "%27", page.Html)

        ' A new session reopens the request by ?ID=, so its lines come from the saved record
        ' before it is unposted.
        Dim again As WebPage = WebPage.LogIn()
        again.Open(Request & "?ID=" & noMinta)
        Assert.Contains("I13OBAT1", again.Html)
        Assert.Contains("I13OBAT2", again.Html)
        again.Submit("btnUnposting", "Batal Posting")
        Assert.DoesNotContain("SUDAH DIPOSTING", again.Html)
    End Sub

    <Fact>
    Public Sub RequestFromALocationTheUserMayNotUseIsRefused()
        Dim page As WebPage = NewRequest("L02", "", "I13OBAT1", "5")
        ' The user has no rights at location L02. The line is refused with a message naming the
        ' warehouse and location, and no request number is given.
        Assert.Contains("Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang Gudang Ruang Rawat dan Lokasi Depo Tanpa Hak", page.Html)
        Assert.Equal("", page.Field("txtNoBukti"))
    End Sub

    <Fact>
    Public Sub ItemPickedAgainFromTheListIsNotAddedAThirdTime()
        Dim page As WebPage = NewRequest("L01", "", "I13OBAT1", "2")
        Dim noMinta As String = page.Field("txtNoBukti")
        page.Submit("btnDone", "Selesai")
        ' After the first line of 2 units, the item list is opened and its letter A link is
        ' clicked; the link's postback target is read from a __doPostBack call with HTML-encoded
        ' quotes.
        page.Submit("btnCLPermintaan", "Pilih Barang")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "__doPostBack\(&#39;(listSearch\$[^&]*)&#39;,&#39;&#39;\)"">A<").Groups(1).Value)
        Dim row As String = Regex.Match(page.Html, "gridCLPermintaan_(ctl\d+)__lblKdBarang[^>]*>I13OBAT1<").Groups(1).Value
        ' Ticks I13OBAT1 in the list with 3 units and saves; the request then holds two lines of
        ' the item, the typed one and the picked one.
        page.Submit("gridCLPermintaan$" & row & "$_chkPesan", "on", "gridCLPermintaan$" & row & "$txtQtySisa", "3", "btnSavePermintaan", "Simpan Permintaan")
        Assert.Equal(2, Regex.Matches(page.Html, "_lblKodeItem[^>]*>I13OBAT1<").Count)
        page.Submit("__EVENTTARGET", "gridPermintaan$ctl00$lbtnAddNewRow")
        page.Submit("__EVENTTARGET", "txtKodeItem", "txtKodeItem", "I13OBAT1")
        ' Adding the same item by hand a third time is refused with this message.
        page.Submit("txtKuantitas", "4", "btnAddNewRow", "Simpan Item")
        Assert.Contains("Anda telah memasukkan Item Permintaan Pembelian untuk Kode Item ini!", page.Html)
        ' Reopening by number shows that the saved request still has two lines of the item.
        page.Open(Request & "?ID=" & noMinta)
        Assert.Equal(2, Regex.Matches(page.Html, "_lblKodeItem[^>]*>I13OBAT1<").Count)
    End Sub

    <Fact>
    Public Sub PostedRequestIsApprovedAndProcessedIntoAPostedDistribution()
        Dim page As WebPage = NewRequest("L01", "CITO UNTUK PASIEN", "I13OBAT1", "3", "I13OBAT2", "4")
        Dim noMinta As String = page.Field("txtNoBukti")
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        page.Open("/Web/InfoKeteranganPermintaan.aspx?nominta=" & noMinta)
        Assert.Contains("CITO UNTUK PASIEN", page.Html)

        page.Open("/Web/ApprovalPermintaanBarang.aspx")
        ' The approval list, filtered by department U13A, must hold one row for each line of the
        ' new request.
        page.Submit("__EVENTTARGET", "ddlBagian", "ddlBagian", "U13A")
        Dim rows As List(Of String) = RowsOf(page, noMinta)
        Assert.Equal(2, rows.Count)
        ' Both rows are ticked and processed. The grid is read again after the postback, and the
        ' second row's approval box must come back checked.
        page.Submit("gridPermintaan$" & rows(0) & "$_chkApproval", "on", "gridPermintaan$" & rows(1) & "$_chkApproval", "on", "btnProses", "Proses")
        Assert.Matches("name=""gridPermintaan\$" & RowsOf(page, noMinta)(1) & "\$_chkApproval"" checked", page.Html)

        page.Open("/Web/kontrolPermintaan2.aspx")
        page.Submit("__EVENTTARGET", "ddlBagian", "ddlBagian", "U13A")
        rows = RowsOf(page, noMinta)
        ' On the second control page both approved rows are ticked for distribution. Processing
        ' answers with the new distribution number inside an opendist link.
        page.Submit("gridPermintaan$" & rows(0) & "$_chkDistribusi", "on", "gridPermintaan$" & rows(1) & "$_chkDistribusi", "on", "btnProses", "Proses")
        Dim noDist As String = Regex.Match(page.Html, "No. Bukti Distribusi baru: <a href=JavaScript:opendist\('(MT\w+)'\)").Groups(1).Value
        ' A failed match yields an empty group, so this asserts that a distribution was created.
        Assert.NotEqual("", noDist)

        page.Open(Distribution & "?ID=" & noDist)
        ' The distribution goes to the requesting warehouse, G13, and shows CETIRIZINE 10 TAB
        ' among its lines; approving posts it, as the reopened page shows.
        Assert.Equal("G13", page.Field("txtGudang2"))
        Assert.Contains(">CETIRIZINE 10 TAB<", page.Html)
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        page.Open(Distribution & "?ID=" & noDist)
        Assert.Contains("SUDAH DIPOSTING", page.Html)
    End Sub

    <Fact>
    Public Sub WarehouseControlSendsAPostedRequestAsADistribution()
        Dim page As WebPage = NewRequest("L01", "", "I13OBAT1", "3")
        Dim noMinta As String = page.Field("txtNoBukti")
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        page.Open("/Web/KontrolPermintaan.aspx")
        ' Filters by distributing warehouse G01, requesting warehouse G13 and location L01 before
        ' showing the list. The row is then found by its id, whose parts are joined by
        ' underscores, not dollars.
        page.Submit("__EVENTTARGET", "txtKodeGudangDist", "txtKodeGudangDist", "G01")
        page.Submit("__EVENTTARGET", "txtKodeGudangMinta", "txtKodeGudangMinta", "G13")
        page.Submit("ddlLokasiMinta", "L01", "btnRefresh", "Tampilkan")
        Dim row As String = Regex.Match(page.Html, "gridPermintaan_(ctl\d+)__lblNoMinta[^>]*>" & noMinta & "<").Groups(1).Value
        ' The process button on this page is btnProcess, not btnProses.
        page.Submit("gridPermintaan$" & row & "$_chkDistribusi", "on", "btnProcess", "Proses")
        Dim noDist As String = Regex.Match(page.Html, "No. Bukti Distribusi baru: <a href=JavaScript:opendist\('(MT\w+)'\)").Groups(1).Value
        page.Open(Distribution & "?ID=" & noDist)
        Assert.Equal("G13", page.Field("txtGudang2"))
        ' The request held only I13OBAT1, so ASAM MEFENAMAT 500 TAB is the name the page shows for
        ' that item.
        Assert.Contains(">ASAM MEFENAMAT 500 TAB<", page.Html)
    End Sub

    <Fact>
    Public Sub ControlOfRequestsRefusesToProcessNothing()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/kontrolPermintaan2.aspx")
        ' Processing with no row ticked returns an alert script instead of a distribution.
        page.Submit("btnProses", "Proses")
        Assert.Contains("alert('Anda belum memilih item!')", page.Html)
        page.Open("/Web/KontrolPermintaan.aspx")
        ' Showing requests without a warehouse filter is refused with this message.
        page.Submit("btnRefresh", "Tampilkan")
        Assert.Contains("Maaf, Anda harus mengisi filter gudang anda jika tidak ingin melihat permintaan dari semua gudang", page.Html)
    End Sub

    ''' <summary>A distribution from one warehouse to another, both at L01, with lines (item, quantity), saved line by line.</summary>
    Private Shared Function NewDistribution(ByVal fromGudang As String, ByVal toGudang As String, ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Distribution)
        ' The source and target warehouses are posted as event targets before any line is added.
        page.Submit("__EVENTTARGET", "txtGudang1", "txtGudang1", fromGudang)
        page.Submit("__EVENTTARGET", "txtGudang2", "txtGudang2", toGudang)
        For i As Integer = 0 To lines.Length - 2 Step 2
            ' Each new row also posts location L01 for both sides, then the item-code postback,
            ' then the quantity and save, as in NewRequest.
            page.Submit("__EVENTTARGET", "gridDistribusiDt$ctl00$lbtnAddNewRow", "ddlLokasi1", "L01", "ddlLokasi2", "L01")
            page.Submit("__EVENTTARGET", "txtFldKdBarang", "txtFldKdBarang", lines(i))
            page.Submit("txtFldQtyDist", lines(i + 1), "DistribusiDt_btnAddNewRow", "Simpan Item")
        Next
        Return page
    End Function

    <Fact>
    Public Sub DistributionOfTwoItemsIsSavedPostedPrintedAndReadBack()
        ' Stock of I13OBAT1 at the source, G01, and of I13OBAT2 at the target, G13, before the
        ' distribution.
        Dim before() As Double = {WebPage.Stock("I13OBAT1", "G01"), WebPage.Stock("I13OBAT2", "G13")}
        Dim page As WebPage = NewDistribution("G01", "G13", "I13OBAT1", "5", "I13OBAT2", "7")
        Dim noDist As String = page.Field("txtNodistribusi")
        Assert.StartsWith("MT", noDist)
        page.Submit("DistribusiDt_btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.Contains("SUDAH DIPOSTING", page.Html)
        ' Posting takes 5 from the source and adds 7 at the target: before {100, 20} must read
        ' {95, 27}. The arrays are compared in order.
        Assert.Equal({before(0) - 5, before(1) + 7}, {WebPage.Stock("I13OBAT1", "G01"), WebPage.Stock("I13OBAT2", "G13")})
        page.Submit("btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("PrintPreview.aspx?rpt=89022&par=%27" & noDist & "%27", page.Html)

        Dim again As WebPage = WebPage.LogIn()
        again.Open(Distribution & "?ID=" & noDist)
        Assert.Equal("G13", again.Field("txtGudang2"))
        Assert.Contains(">I13OBAT1<", again.Html)
        Assert.Contains(">I13OBAT2<", again.Html)
    End Sub

    <Fact>
    Public Sub DistributionOfAnItemThatTheWarehouseDoesNotHoldIsRefused()
        ' I13INIT1 is not held at G01/L01, so its line is refused.
        Dim page As WebPage = NewDistribution("G01", "G13", "I13INIT1", "1")
        Assert.Contains("Maaf, Barang ini tidak ada di gudang dan lokasi ini", page.Html)
    End Sub

    <Fact>
    Public Sub DistributionFromAWarehouseOtherThanTheUsersIsRefused()
        ' G13 as a source is a warehouse the user may not transact in, so the line is refused.
        Dim page As WebPage = NewDistribution("G13", "G01", "I13HIST", "1")
        Assert.Contains("Maaf, Anda tidak berhak untuk melakukan transaksi pada gudang dan lokasi ini.", page.Html)
    End Sub

    <Fact>
    Public Sub OutpatientUsageOfTwoItemsIsRecordedAndPosted()
        Dim page As WebPage = WebPage.LogIn()
        ' The usage page is opened by registration n, transaction t and user; the patient name
        ' shown confirms that the registration was found.
        page.Open("/Web/PemakaianBarang_RJ.aspx?n=RJ13-0001&t=RJT13-0001&UID=admin")
        Assert.Contains("Dewi Kartika", page.Html)
        ' Two lines, each added by opening the row, posting the code and saving the quantity; the
        ' page then counts 2 items.
        For Each line As String() In New String()() {New String() {"I13OBAT1", "2"}, New String() {"I13OBAT2", "3"}}
            page.Submit("__EVENTTARGET", "section1302$btnAddNewRow")
            page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", line(0))
            page.Submit("AddNewRow_txtQty", line(1), "btnAddNewRow", "Simpan")
        Next
        Assert.Contains("Jumlah barang yang dipakai: 2 item", page.Html)
        page.Submit("section1302$btnPostingItem", "Posting")
        page.Open("/Web/PemakaianBarang_RJ.aspx?n=RJ13-0001&t=RJT13-0001&UID=admin")
        ' After posting, the reopened page renders the Posting button disabled and still lists the
        ' lines.
        Assert.Contains("name=""section1302$btnPostingItem"" value=""Posting"" disabled", page.Html)
        Assert.Contains(">I13OBAT2<", page.Html)
    End Sub

    ''' <summary>The initial stock page at warehouse G13, location L01, with an item (code, quantity) entered.</summary>
    Private Shared Function InitialStockOf(ByVal page As WebPage, ByVal item As String, ByVal qty As String) As WebPage
        ' Works on a page the caller has already opened at InitialStock with the warehouse set. It
        ' only adds one line, and it returns the same page so the caller can read its Html.
        page.Submit("__EVENTTARGET", "gridInisialisasi$ctl00$lbtnAddNewRow")
        page.Submit("__EVENTTARGET", "txtFldKdBarang", "txtFldKdBarang", item)
        page.Submit("txtFldQtyDist", qty, "btnAddNewRow", "Simpan Item")
        Return page
    End Function

    <Fact>
    Public Sub InitialStockOfTwoItemsIsPosted()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(InitialStock)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G13")
        InitialStockOf(page, "I13INIT1", "25")
        InitialStockOf(page, "I13INIT2", "40")
        Assert.Contains(">I13INIT1<", page.Html)
        Assert.Contains(">VITAMIN C 50 TAB<", page.Html)
        ' Approving posts the lines, after which neither code is shown on the page.
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.DoesNotContain(">I13INIT1<", page.Html)
        Assert.DoesNotContain(">I13INIT2<", page.Html)
    End Sub

    <Fact>
    Public Sub InitialStockOfAnItemWithMovementsOrWithoutPriceIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(InitialStock)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G13")
        ' I13HIST already has movements at the warehouse, so its initial stock is refused.
        Assert.Contains("Maaf, Barang ini telah pernah ada transaksi di gudang dan lokasi ini", InitialStockOf(page, "I13HIST", "5").Html)
        ' The page is opened and the warehouse set again, so the second check starts without the
        ' first refusal's state.
        page.Open(InitialStock)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G13")
        ' I13NOHRG has no stock price, so its initial stock is refused.
        Assert.Contains("Maaf, Barang ini belum mempunyai harga stock", InitialStockOf(page, "I13NOHRG", "5").Html)
    End Sub

    ''' <summary>An adjustment of an item at G01/L01 by a quantity, saved and approved; the page opened
    ''' again by its number.</summary>
    Private Shared Function ApprovedAdjustment(ByVal item As String, ByVal qty As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Adjustment)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G01")
        page.Submit("__EVENTTARGET", "txtKodeBarang", "txtKodeBarang", item)
        ' After the warehouse and item are posted, the page must show the item's current stock,
        ' written as VB turns the Double into text.
        Assert.Contains(">" & WebPage.Stock(item, "G01") & "<", page.Html)
        ' The quantity goes in as a signed change with reason SLSH and is saved in the same
        ' postback; the saved adjustment number starts with AD.
        page.Submit("lblQtyStOpname", qty, "ddlKeterangan", "SLSH", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noAdjust As String = page.Field("txtNoAdjust")
        Assert.StartsWith("AD", noAdjust)
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        ' Posting the number as the event target reloads the saved adjustment, so the caller reads
        ' its stored state after approval.
        page.Submit("__EVENTTARGET", "txtNoAdjust", "txtNoAdjust", noAdjust)
        Return page
    End Function

    <Fact>
    Public Sub AdjustmentIsSavedAndPosted()
        Dim before As Double = WebPage.Stock("I13OBAT1", "G01")
        Dim page As WebPage = ApprovedAdjustment("I13OBAT1", "-5")
        ' The stored quantity reads -5.00, the reason SLSH stays selected, and the stock at G01
        ' falls by 5.
        Assert.Equal("-5.00", page.Field("lblQtyStOpname"))
        Assert.Contains("SUDAH DIPOSTING", page.Html)
        Assert.Contains("<option selected=""selected"" value=""SLSH"">", page.Html)
        Assert.Equal(before - 5, WebPage.Stock("I13OBAT1", "G01"))
    End Sub

    <Fact>
    Public Sub AdjustmentThatLeavesANegativeStockIsNotPosted()
        Dim before As Double = WebPage.Stock("I13OBAT2", "G01")
        ' The change is one more than the stock can give: a stock of 12 gives -13, which would
        ' leave -1. The adjustment is still saved with an AD number but is not posted, and the
        ' stock is unchanged.
        Dim page As WebPage = ApprovedAdjustment("I13OBAT2", CStr(-before - 1))
        Assert.DoesNotContain("SUDAH DIPOSTING", page.Html)
        Assert.Equal(before, WebPage.Stock("I13OBAT2", "G01"))
    End Sub

    <Fact>
    Public Sub AdjustmentOfNothingIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Adjustment)
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G01")
        page.Submit("__EVENTTARGET", "txtKodeBarang", "txtKodeBarang", "I13OBAT2")
        ' A change of zero is refused at save.
        page.Submit("lblQtyStOpname", "0", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Maaf, Penyesuaian tidak bisa dilakukan, kuantitas penyesuaian anda 0", page.Html)
    End Sub
End Class
