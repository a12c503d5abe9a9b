Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Purchasing: purchase requests, their approval and orders made from them, purchase
''' orders with their approval, cash purchases and their returns, returns to suppliers, orders from
''' reorder points, and an item's purchase prices, each driven over HTTP on the running site.
''' </summary>
Public Class PurchasingTests
    ''' <summary>
    ''' Base path of the purchasing pages; the helpers and tests append a page's relative path to
    ''' it, while pages outside this folder are opened by their full path.
    ''' </summary>
    Private Const Pembelian As String = "/Web/secure/transaksi/Farmasi/Pembelian/"

    ''' <summary>Posts the whole form back as a browser does (its fields with their current values),
    ''' with the given fields changed; "!target" clicks the link button or autopostback control target,
    ''' "all:suffix" ticks every check box whose name ends with suffix.</summary>
    Private Shared Function Post(ByVal page As WebPage, ByVal ParamArray changes() As String) As String
        ' Slot 1 holds the postback target. It starts empty, so a post without a "!" entry reaches
        ' the server as a plain button or form submit.
        Dim values As New List(Of String) From {"__EVENTTARGET", ""}
        ' Entries are read in order: a "!" or "all:" entry takes one slot and a name takes two, so
        ' a name must be followed directly by its value. For example, {"a", "1", "!b", "c", "2"}
        ' gives the pairs a=1 and c=2 with target b.
        For i As Integer = 0 To changes.Length - 1
            If changes(i).StartsWith("!") Then
                ' Only one target can be sent. A later "!" entry overwrites an earlier one.
                values(1) = Target(page, changes(i).Substring(1))
            ElseIf changes(i).StartsWith("all:") Then
                ' Every name attribute in the current HTML that ends with the escaped suffix is
                ' ticked as "on". With "$_chkPesan" this ticks the check box of every grid row,
                ' whatever its row prefix.
                For Each m As Match In Regex.Matches(page.Html, "name=""([^""]*" & Regex.Escape(changes(i).Substring(4)) & ")""")
                    values.Add(m.Groups(1).Value) : values.Add("on")
                Next
            Else
                values.Add(changes(i)) : values.Add(changes(i + 1))
                ' Skips the value that was just consumed. A VB For loop lets its counter be
                ' changed inside the body.
                i += 1
            End If
        Next
        ' Callers mostly ignore the returned string and read page.Html and page.Field afterwards,
        ' so they rely on Submit leaving the page on the response.
        Return page.Submit(values.ToArray())
    End Function

    ''' <summary>The postback target of the page whose name ends with <paramref name="suffix"/>.</summary>
    Private Shared Function Target(ByVal page As WebPage, ByVal suffix As String) As String
        ' The page writes the quotes inside __doPostBack as &#39;, so the pattern matches that
        ' encoding. [^&]* stops the capture at the closing quote, and only the first matching
        ' control is used.
        Dim m As Match = Regex.Match(page.Html, "__doPostBack\(&#39;([^&]*" & Regex.Escape(suffix) & ")&#39;")
        ' If no control matches, the suffix itself is sent as the target. This is why callers may
        ' pass a full control name such as "gridPemesanan$ctl00$__lbtnAddNewRow".
        Return If(m.Success, m.Groups(1).Value, suffix)
    End Function

    ''' <summary>A request of BLI0000001 (10 boxes) and BLI0000002 (5 boxes) at warehouse G01, saved (posted).</summary>
    Private Shared Function PostedRequest(ByVal page As WebPage) As String
        ' The steps follow the page's own order. Entering the warehouse code triggers an
        ' autopostback that loads it, and the add-row link opens the entry panel.
        page.Open(Pembelian & "PurchaseRequest/pr.aspx")
        Post(page, "txtKodeGudang", "G01", "!txtKodeGudang")
        Post(page, "!gridPermintaan$ctl00$__lbtnAddNewRow")
        For Each line As String() In {New String() {"BLI0000001", "10"}, New String() {"BLI0000002", "5"}}
            ' Typing the item code and posting back on that field fills in the line's details
            ' before the quantity is saved with the "Simpan Item" button.
            Post(page, "Permintaan_AddNewRow_txtKodeItem", line(0), "!Permintaan_AddNewRow_txtKodeItem")
            Post(page, "Permintaan_AddNewRow_txtKuantitas", line(1), "Permintaan_btnAddNewRow", "Simpan Item")
        Next
        ' "Selesai" closes the entry panel before the toolbar save. The document number is read
        ' from txtNoBukti only after the save has assigned it.
        Post(page, "Permintaan_btnDone", "Selesai")
        Post(page, "!CSSToolbar$lbtnSave")
        Return page.Field("txtNoBukti")
    End Function

    ''' <summary>
    ''' Opens the request approval list, ticks every row that belongs to the given request and
    ''' submits the approval in a single post.
    ''' </summary>
    Private Shared Sub ApproveRequest(ByVal page As WebPage, ByVal noMinta As String)
        page.Open(Pembelian & "PurchaseRequest/ApprovalPR.aspx")
        Dim ticks As New List(Of String)
        ' The tempered pattern runs from one row's _chkApp box to the request number without
        ' passing another _chkApp box. This ties the number to its own row, so a request with two
        ' lines gives two ticks. noMinta goes into the pattern unescaped, which works because
        ' request numbers hold only letters and digits.
        For Each m As Match In Regex.Matches(page.Html, "name=""(gridPermintaanPembelian\$ctl\d+\$)_chkApp""(?:(?!_chkApp"")[\s\S])*?>" & noMinta & "<")
            ticks.Add(m.Groups(1).Value & "_chkApp") : ticks.Add("on")
        Next
        ' A clicked submit button is sent as its name with its caption as the value, just as a
        ' browser sends it.
        ticks.AddRange({"btnApprovalPR", "Simpan Approval"})
        Post(page, ticks.ToArray())
    End Sub

    ''' <summary>An order from PBF01 of BLI0000001 (20 boxes) and BLI0000002 (3 boxes), saved and posted.</summary>
    Private Shared Function PostedOrder(ByVal page As WebPage) As String
        page.Open(Pembelian & "PurchaseOrder/po.aspx")
        Post(page, "txtKodeSupplier", "PBF01", "!txtKodeSupplier")
        Post(page, "!gridPemesanan$ctl00$__lbtnAddNewRow")
        For Each line As String() In {New String() {"BLI0000001", "20"}, New String() {"BLI0000002", "3"}}
            Post(page, "Pemesanan_AddNewRow_txtKodeItem", line(0), "!Pemesanan_AddNewRow_txtKodeItem")
            Post(page, "Pemesanan_AddNewRow_txtKuantitas", line(1), "Pemesanan_btnAddNewRow", "Simpan Item")
        Next
        Post(page, "Pemesanan_btnDone", "Selesai")
        ' The order is finished with the toolbar Approve link rather than Save, and the number is
        ' read after that post.
        Post(page, "!CSSToolbar$lbtnApprove")
        Return page.Field("txtNoBukti")
    End Function

    ''' <summary>A cash purchase from PBF02 of BLI0000001 (2 boxes) and BLI0000002 (1 box), saved and posted.</summary>
    Private Shared Function PostedCashPurchase(ByVal page As WebPage) As String
        page.Open(Pembelian & "PembelianTunai/pembelianCash.aspx")
        Post(page, "txtKodeSupplier", "PBF02", "!txtKodeSupplier")
        Post(page, "!gridPembBebas$ctl00$__lbtnAddNewRow")
        For Each line As String() In {New String() {"BLI0000001", "2"}, New String() {"BLI0000002", "1"}}
            Post(page, "PembBebas_AddNewRow_txtKodeItem", line(0), "!PembBebas_AddNewRow_txtKodeItem")
            ' Cash purchase lines also take an expiry date, given in day-month-year form, in the
            ' same post as the quantity.
            Post(page, "PembBebas_AddNewRow_txtKuantitas", line(1), "PembBebas_AddNewRow_txtExpired", "31-12-2027", "PembBebas_btnAddNewRow", "Simpan Item")
        Next
        Post(page, "PembBebas_btnDone", "Selesai")
        Post(page, "!CSSToolbar$lbtnApprove")
        Return page.Field("txtNoBukti")
    End Function

    Private Shared Function IsPosted(ByVal page As WebPage) As Boolean
        ' [^>]* keeps the match inside the chkPosting tag, so the result is true only when that
        ' box itself carries a checked attribute.
        Return Regex.IsMatch(page.Html, "id=""chkPosting""[^>]*checked")
    End Function

    <Fact>
    Public Sub EveryPurchasingPageOpensFromTheMenu()
        ' Every test logs in on its own page and creates the documents it needs, but all tests
        ' share the site's data, such as suppliers, items and the receipt BP25000040.
        Dim page As WebPage = WebPage.LogIn()
        ' The menu HTML is kept before the loop because each Open replaces page.Html.
        Dim menu As String = page.Html
        For Each url As String In {"PurchaseRequest/pr.aspx", "PurchaseRequest/ApprovalPR.aspx", "PurchaseRequest/PermintaanPembelian.aspx",
                                   "PurchaseOrder/po.aspx", "ApprovalPemesanan.aspx", "PembelianTunai/pembelianCash.aspx", "PembelianTunai/retur.aspx",
                                   "ReturPembelian/returPemb.aspx", "/Web/secure/../ProsesROP.aspx", "/Web/secure/../SalinPesanan.aspx", "/Web/secure/InformasiHargaBeliItem.aspx"}
            Dim href As String = If(url.StartsWith("/"), url, Pembelian & url)
            Assert.Contains("href=""" & href & """", menu)
            page.Open(href)
            Assert.Equal(HttpStatusCode.OK, page.Status)
            Assert.Contains("<form", page.Html)
        Next
    End Sub

    <Fact>
    Public Sub RequestOfTwoItemsIsEnteredAndPosted()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        ' Request numbers are PR followed by eight digits. Orders use PS, cash purchases PC and
        ' returns RT.
        Assert.Matches("^PR\d{8}$", noMinta)
        Assert.True(IsPosted(page))
        Assert.Contains(">Parasetamol 500 mg tablet<", page.Html)
        Assert.Contains(">Amoksisilin 500 mg kapsul<", page.Html)
        Assert.Contains(">10.00<", page.Html)
        Assert.Contains(">5.00<", page.Html)
        Dim n As Func(Of String, Double) = Function(f) Double.Parse(page.Field(f), Globalization.CultureInfo.InvariantCulture)
        ' Checks that the discount and the total after discount add back up to the gross total.
        ' Rounding to two decimals absorbs floating-point error in the sum.
        Assert.Equal({1000000.0, 1000000.0}, {n("lblTotal"), Math.Round(n("lblDiskon") + n("lblTotalAftDisc"), 2)})
    End Sub

    <Fact>
    Public Sub RequestLinesAreApproved()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        page.Open(Pembelian & "PurchaseRequest/ApprovalPR.aspx")
        ' Before approval the request number is listed; afterwards it must no longer be.
        Assert.Contains(">" & noMinta & "<", page.Html)
        ApproveRequest(page, noMinta)
        Assert.DoesNotContain(">" & noMinta & "<", page.Html)
    End Sub

    <Fact>
    Public Sub ApprovedRequestBecomesOrdersPerSupplier()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        ApproveRequest(page, noMinta)
        page.Open(Pembelian & "PurchaseRequest/PermintaanPembelian.aspx")
        Dim ticks As New List(Of String)
        ' Uses the same row-tying pattern as ApproveRequest, but with the _chkPO boxes of the list
        ' of approved requests.
        For Each m As Match In Regex.Matches(page.Html, "name=""(gridPermintaanPembelian\$ctl\d+\$)_chkPO""(?:(?!_chkPO"")[\s\S])*?>" & noMinta & "<")
            ticks.Add(m.Groups(1).Value & "_chkPO") : ticks.Add("on")
        Next
        ticks.AddRange({"btnGeneratedPO", "Buat PO"})
        Post(page, ticks.ToArray())
        ' Captures the supplier code and the new PS number from each confirmation. Two matches
        ' mean the two lines were split into one order per supplier.
        Dim orders As MatchCollection = Regex.Matches(page.Html, "SupplierID: <b>(PBF0\d)</b> No. Bukti PO baru: <a href=JavaScript:openpo\('(PS\d{8})'\)")
        Assert.Equal(2, orders.Count)
        page.Open(Pembelian & "PurchaseOrder/po.aspx?id=" & orders(0).Groups(2).Value)
        ' The order reopened by ?id= must carry the supplier named in its confirmation and show
        ' the request number it came from.
        Assert.Equal(orders(0).Groups(1).Value, page.Field("txtKodeSupplier"))
        Assert.Contains(">" & noMinta & "<", page.Html)
        page.Open(Pembelian & "PurchaseRequest/PermintaanPembelian.aspx")
        ' Once ordered, the request leaves the list of open approved requests.
        Assert.DoesNotContain(">" & noMinta & "<", page.Html)
    End Sub

    <Fact>
    Public Sub RequestLinesClosedAndOrderedInOneClickAreAllDone()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        ApproveRequest(page, noMinta)
        page.Open(Pembelian & "PurchaseRequest/PermintaanPembelian.aspx")
        Dim rows As MatchCollection = Regex.Matches(page.Html, "name=""(gridPermintaanPembelian\$ctl\d+\$)_chkPO""(?:(?!_chkPO"")[\s\S])*?>" & noMinta & "<")
        ' Needs at least two rows for the request. The first line is closed with _chkTutup and the
        ' second ordered with _chkPO in one post, and the request must then be gone from the list.
        Post(page, rows(0).Groups(1).Value & "_chkTutup", "on", rows(1).Groups(1).Value & "_chkPO", "on", "btnGeneratedPO", "Buat PO")
        Assert.Contains("No. Bukti PO baru", page.Html)
        page.Open(Pembelian & "PurchaseRequest/PermintaanPembelian.aspx")
        Assert.DoesNotContain(">" & noMinta & "<", page.Html)
    End Sub

    <Fact>
    Public Sub ForeignCurrencyOrderAtRateOneIsNotApproved()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "PurchaseOrder/po.aspx")
        Post(page, "txtKodeSupplier", "PBF01", "!txtKodeSupplier")
        ' Switching the currency posts back on the drop-down. No exchange rate is entered
        ' afterwards, so the order keeps the rate the page shows for USD.
        Post(page, "ddlMataUang", "USD", "!ddlMataUang")
        Post(page, "!gridPemesanan$ctl00$__lbtnAddNewRow")
        Post(page, "Pemesanan_AddNewRow_txtKodeItem", "BLI0000001", "!Pemesanan_AddNewRow_txtKodeItem")
        Post(page, "Pemesanan_AddNewRow_txtKuantitas", "2", "Pemesanan_btnAddNewRow", "Simpan Item")
        Post(page, "Pemesanan_btnDone", "Selesai")
        ' The number is read after "Selesai" because the refused approval is expected to leave the
        ' order unposted under that number.
        Dim noPesan As String = page.Field("txtNoBukti")
        Post(page, "!CSSToolbar$lbtnApprove")
        Assert.Contains("Cek kembali nilai Kurs Anda.", page.Html)
        page.Open(Pembelian & "PurchaseOrder/po.aspx?id=" & noPesan)
        Assert.False(IsPosted(page))
    End Sub

    <Fact>
    Public Sub OrderOfTwoLinesIsSavedPostedAndUnposted()
        Dim page As WebPage = WebPage.LogIn()
        Dim noPesan As String = PostedOrder(page)
        Assert.Matches("^PS\d{8}$", noPesan)
        page.Open(Pembelian & "PurchaseOrder/po.aspx?id=" & noPesan)
        Assert.True(IsPosted(page))
        ' Totals are read as displayed, with comma thousands separators and two decimals.
        Assert.Equal("1,244,000.00", page.Field("lblTotal"))
        ' The Unposting button clears the posting flag on the same reopened order.
        Post(page, "btnUnposting", "Unposting")
        Assert.False(IsPosted(page))
    End Sub

    <Fact>
    Public Sub PostedOrderIsApprovedAndPrinted()
        Dim page As WebPage = WebPage.LogIn()
        Dim noPesan As String = PostedOrder(page)
        page.Open(Pembelian & "ApprovalPemesanan.aspx")
        Post(page, "btnPreview", "Tampilkan")
        ' The approval list must show the new order number in exactly two cells, the same count as
        ' the order's two lines.
        Assert.Equal(2, Regex.Matches(page.Html, ">" & noPesan & "<").Count)
        Dim ticks As New List(Of String)
        For Each m As Match In Regex.Matches(page.Html, "name=""(gridMaintSP\$ctl\d+\$)_chkPesan""(?:(?!_chkPesan"")[\s\S])*?>" & noPesan & "<")
            ticks.Add(m.Groups(1).Value & "_chkPesan") : ticks.Add("on")
        Next
        ' A "!" entry takes one slot, so the toolbar save can follow the tick pairs without
        ' breaking their pairing.
        ticks.Add("!CSSToolbar$lbtnSave")
        Post(page, ticks.ToArray())
        Assert.Contains(">1,244,000.00<", page.Html)
        Post(page, "!grdApprovalConfirmation$ctl01$_lbtnCetakDenganHarga")
        ' The print link passes the order number as a quoted report parameter, with the quotes
        ' URL-encoded as %27.
        Assert.Contains("PrintPreview.aspx?rpt=89003&par=%27" & noPesan & "%27", page.Html)
        page.Open(Pembelian & "ApprovalPemesanan.aspx")
        Post(page, "btnPreview", "Tampilkan")
        ' After approval the order drops out of the approval list but stays posted with an
        ' unchanged total.
        Assert.DoesNotContain(">" & noPesan & "<", page.Html)
        page.Open(Pembelian & "PurchaseOrder/po.aspx?id=" & noPesan)
        Assert.True(IsPosted(page))
        Assert.Equal("1,244,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub SuppliersOrderIsChosenForCopying()
        Dim page As WebPage = WebPage.LogIn()
        Dim noPesan As String = PostedOrder(page)
        page.Open("/Web/SalinPesanan.aspx?i=PBF01")
        Assert.Contains("PT Farma Sehat", page.Html)
        ' Finds the edit link in the row that shows this order number, without passing another
        ' row's edit link. A "!" lookup could not choose among rows, because it takes the first
        ' link ending with the suffix.
        Dim row As Match = Regex.Match(page.Html, "__doPostBack\(&#39;(gridSalinPesanan\$ctl\d+\$__lbtnEdit)&#39;(?:(?!__lbtnEdit)[\s\S])*?>" & noPesan & "<")
        ' The captured full control name is sent directly as the __EVENTTARGET pair.
        Post(page, "__EVENTTARGET", row.Groups(1).Value)
        Assert.Contains(">Salin</a>", page.Html)
    End Sub

    <Fact>
    Public Sub CashPurchaseIsSavedAndPosted()
        Dim page As WebPage = WebPage.LogIn()
        Dim noBukti As String = PostedCashPurchase(page)
        Assert.Matches("^PC\d{8}$", noBukti)
        Assert.True(IsPosted(page))
        Assert.Equal("200,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub NewCashPurchaseApprovedBeforeItHasANumberIsPosted()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "PembelianTunai/pembelianCash.aspx")
        Post(page, "txtKodeSupplier", "PBF02", "!txtKodeSupplier")
        ' Approving straight after choosing the supplier, with no lines and no number yet, must
        ' still assign a PC number and post the purchase.
        Post(page, "!CSSToolbar$lbtnApprove")
        Assert.Matches("^PC\d{8}$", page.Field("txtNoBukti"))
        Assert.True(IsPosted(page))
    End Sub

    <Fact>
    Public Sub EditedCashPurchaseLineShowsTheFactorOfItsUnit()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "PembelianTunai/pembelianCash.aspx")
        Post(page, "txtKodeSupplier", "PBF02", "!txtKodeSupplier")
        Post(page, "!gridPembBebas$ctl00$__lbtnAddNewRow")
        Post(page, "PembBebas_AddNewRow_txtKodeItem", "BLI0000001", "!PembBebas_AddNewRow_txtKodeItem")
        Post(page, "PembBebas_AddNewRow_txtKuantitas", "2", "PembBebas_AddNewRow_txtExpired", "31-12-2027", "PembBebas_btnAddNewRow", "Simpan Item")
        ' ctl01 is the first line of the grid. Editing it loads the line back into the entry
        ' panel, where its unit factor is read.
        Post(page, "!gridPembBebas$ctl01$__lbtnEdit")
        Assert.Equal("100.00", page.Field("PembBebas_AddNewRow_txtFaktor"))
    End Sub

    <Fact>
    Public Sub CashPurchaseIsReturnedAndPosted()
        Dim page As WebPage = WebPage.LogIn()
        Dim noBukti As String = PostedCashPurchase(page)
        page.Open(Pembelian & "PembelianTunai/retur.aspx")
        Post(page, "txtNoBPB", noBukti, "!txtNoBPB")
        Assert.Equal("PBF02", page.Field("txtKodeSupplier"))
        Post(page, "btnSalinRetur", "Salin dari pembelian")
        ' Every copied purchase line is ticked and 1 is returned from each of the two rows before
        ' the return is saved.
        Post(page, "all:$_chkPesan", "gridSalinPembelian$ctl01$txtQtyRetur", "1", "gridSalinPembelian$ctl02$txtQtyRetur", "1", "btnSaveRetur", "Simpan retur")
        Assert.Matches("^RT\d{8}$", page.Field("txtNoRetur"))
        Assert.Equal("148,000.00", page.Field("lblTotal"))
        Post(page, "!CSSToolbar$lbtnApprove")
        Assert.True(IsPosted(page))
        page.Open(Pembelian & "PembelianTunai/retur.aspx")
        Post(page, "txtNoBPB", noBukti, "!txtNoBPB")
        Post(page, "btnSalinRetur", "Salin dari pembelian")
        ' After the posted return, copying again shows what is left to return: the first line was
        ' bought 2 and returned 1, leaving 1; the second was bought 1 and returned 1, leaving 0.
        Assert.Equal("1", page.Field("gridSalinPembelian$ctl01$txtQtySisa"))
        Assert.Equal("0", page.Field("gridSalinPembelian$ctl02$txtQtySisa"))
    End Sub

    <Fact>
    Public Sub ReceivedGoodsAreReturnedToTheSupplier()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "ReturPembelian/returPemb.aspx")
        ' Receipt BP25000040 must exist in the shared data with supplier PBF01; the following
        ' assertion checks that the receipt brings this supplier in.
        Post(page, "txtNoBPB", "BP25000040", "!txtNoBPB")
        Assert.Equal("PBF01", page.Field("txtKodeSupplier"))
        Post(page, "!gridRetur$ctl00$__lbtnAddNewRow")
        For Each item As String In {"BLI0000001", "BLI0000002"}
            Post(page, "Retur_AddNewRow_txtKodeItem", item, "!Retur_AddNewRow_txtKodeItem")
            Post(page, "Retur_AddNewRow_txtKuantitas", "20", "Retur_btnAddNewRow", "Simpan Item")
        Next
        Post(page, "Retur_btnDone", "Selesai")
        ' The total is checked before approval; approving then assigns the RT number and posts the
        ' return.
        Assert.Equal("30,000.00", page.Field("lblTotal"))
        Post(page, "!CSSToolbar$lbtnApprove")
        Assert.Matches("^RT\d{8}$", page.Field("txtNoRetur"))
        Assert.True(IsPosted(page))
    End Sub

    <Fact>
    Public Sub UsageOfLastMonthBecomesOrdersPerSupplier()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/ProsesROP.aspx")
        ' Processing must run before the reorder calculation, as two separate posts.
        Post(page, "btnProsesROP", "Proses ROP")
        Post(page, "btnHitungReorder", "Hitung Reorder")
        ' The first row's supplier cell holds the supplier's name followed by its code in
        ' brackets.
        Assert.Equal("PT Farma Sehat [PBF01]", page.Field("section1$gridReorderPO$ctl01$txtPBF"))
        Post(page, "all:$_chkPesan", "btnGeneratedPO", "Buat PO")
        ' This page reports new orders in an English message, unlike the confirmation on the
        ' request list.
        Dim orders As MatchCollection = Regex.Matches(page.Html, "New PO number just created: <a href=JavaScript:openpo\('(PS\d{8})'\)")
        Assert.Equal(2, orders.Count)
        page.Open(Pembelian & "PurchaseOrder/po.aspx?id=" & orders(0).Groups(1).Value)
        Assert.Contains(">Parasetamol 500 mg tablet<", page.Html)
        Assert.Contains(">50,000.00<", page.Html)
    End Sub

    <Fact>
    Public Sub UsageItemWithoutQuantityIsSkippedAndTheOthersOrdered()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/ProsesROP.aspx")
        Post(page, "btnProsesROP", "Proses ROP")
        Post(page, "btnHitungReorder", "Hitung Reorder")
        ' Ticks every row but empties the first row's order quantity. That row must be skipped
        ' with a message while exactly one order is made from the rest.
        Post(page, "all:$_chkPesan", "section1$gridReorderPO$ctl01$txtQtyPesan", "", "btnGeneratedPO", "Buat PO")
        Assert.Contains("skipped: invalid order quantity or supplier.", page.Html)
        Assert.Equal(1, Regex.Matches(page.Html, "New PO number just created: <a href=JavaScript:openpo\('PS\d{8}'\)").Count)
    End Sub

    <Fact>
    Public Sub PurchasePricesOfAnItemAreShown()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/secure/InformasiHargaBeliItem.aspx?i=BLI0000001")
        Assert.Contains("Parasetamol 500 mg tablet", page.Html)
        Assert.Contains("48,000.00", page.Html)
        ' Changing the item posts back and replaces the price list, so the first item's price must
        ' no longer appear.
        Post(page, "txtKodeItem", "BLI0000002", "!txtKodeItem")
        Assert.Contains("95,000.00", page.Html)
        Assert.DoesNotContain("48,000.00", page.Html)
    End Sub

    <Fact>
    Public Sub SortingAnItemsPurchasePricesKeepsItsItemWhileAnotherWindowShowsAnother()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/secure/InformasiHargaBeliItem.aspx?i=BLI0000001")
        Dim firstWindow As String = page.Html, firstUrl As String = page.Url
        page.Open("/Web/secure/InformasiHargaBeliItem.aspx?i=BLI0000002")
        ' Puts the first window's HTML and URL back onto the page, so the sort postback is sent
        ' from that older form after a second item was opened. The result must still list the
        ' first item's prices.
        page.Html = firstWindow : page.Url = firstUrl
        Post(page, "!gridInformasiHarga$ctl00$ctl03")
        Assert.Contains("48,000.00", page.Html)
        Assert.DoesNotContain("95,000.00", page.Html)
    End Sub

    <Fact>
    Public Sub OrderWithoutSupplierIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        ApproveRequest(page, noMinta)
        page.Open(Pembelian & "PurchaseRequest/PermintaanPembelian.aspx")
        Dim row As String = Regex.Match(page.Html, "name=""(gridPermintaanPembelian\$ctl\d+\$)_chkPO""(?:(?!_chkPO"")[\s\S])*?>" & noMinta & "<").Groups(1).Value
        ' The row's supplier text is overwritten with "UNDEFINED []" to make the order creation
        ' refuse.
        Post(page, row & "_chkPO", "on", row & "TxtSupplier", "UNDEFINED []", "btnGeneratedPO", "Buat PO")
        Assert.Contains("Anda Belum memilih Supplier !", page.Html)
    End Sub

    <Fact>
    Public Sub ZeroQuantityIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        Dim noMinta As String = PostedRequest(page)
        page.Open(Pembelian & "PurchaseRequest/ApprovalPR.aspx")
        Dim row As String = Regex.Match(page.Html, "name=""(gridPermintaanPembelian\$ctl\d+\$)_chkApp""(?:(?!_chkApp"")[\s\S])*?>" & noMinta & "<").Groups(1).Value
        ' A quantity of 0 typed into the approval row must be refused.
        Post(page, row & "_chkApp", "on", row & "txtQtyMinta", "0", "btnApprovalPR", "Simpan Approval")
        Assert.Contains("Qty. minta harus lebih dari 0 !", page.Html)
    End Sub

    <Fact>
    Public Sub ReturnOfMoreThanWasReceivedIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "ReturPembelian/returPemb.aspx")
        Post(page, "txtNoBPB", "BP25000040", "!txtNoBPB")
        Post(page, "!gridRetur$ctl00$__lbtnAddNewRow")
        For Each qty As String In {"60", "41"}
            Post(page, "Retur_AddNewRow_txtKodeItem", "BLI0000002", "!Retur_AddNewRow_txtKodeItem")
            Post(page, "Retur_AddNewRow_txtKuantitas", qty, "Retur_btnAddNewRow", "Simpan Item")
            ' The refusal message must appear only for the second line. 60 alone is accepted,
            ' while 60 + 41 = 101 exceeds what the receipt holds for BLI0000002.
            Assert.Equal(qty = "41", page.Html.Contains("Jumlah Qty Retur tidak boleh lebih dari Qty Penerimaan !"))
        Next
    End Sub

    <Fact>
    Public Sub ReturnLineOpenedForChangeIsKeptWhenThePanelIsClosed()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Pembelian & "ReturPembelian/returPemb.aspx")
        Post(page, "txtNoBPB", "BP25000040", "!txtNoBPB")
        Post(page, "!gridRetur$ctl00$__lbtnAddNewRow")
        Post(page, "Retur_AddNewRow_txtKodeItem", "BLI0000001", "!Retur_AddNewRow_txtKodeItem")
        Post(page, "Retur_AddNewRow_txtKuantitas", "20", "Retur_btnAddNewRow", "Simpan Item")
        ' Opening the saved line for change and then closing the panel with "Selesai" must not
        ' drop the line.
        Post(page, "!gridRetur$ctl01$__lbtnEdit")
        Post(page, "Retur_btnDone", "Selesai")
        Dim noRetur As String = page.Field("txtNoRetur")
        page.Open(Pembelian & "ReturPembelian/returPemb.aspx")
        Post(page, "txtNoRetur", noRetur, "!txtNoRetur")
        ' 10,000.00 for 20 units is 500 per unit, so changing the quantity to 25 must give 25 ×
        ' 500 = 12,500.00.
        Assert.Equal("10,000.00", page.Field("lblTotal"))
        Post(page, "!gridRetur$ctl01$__lbtnEdit")
        Post(page, "Retur_AddNewRow_txtKuantitas", "25", "Retur_btnAddNewRow", "Simpan Item")
        Assert.Equal("12,500.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub ReceiptLinesAreLookedUpForAReturn()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/searchresults2.aspx?bt=fcnttrm&fn=kdbarang&sv=&bpb=BP25000040")
        ' The lookup row passes the receipt line's key and the item name back to the opener.
        Assert.Contains("CloseWindow(new Array(&#39;7d7a1f3e-0b1c-4b8e-9a51-2f6c3f0e4a02&#39;, &#39;Amoksisilin 500 mg kapsul&#39;))", page.Html)
        page.Open(Pembelian & "ReturPembelian/returPemb.aspx")
        Post(page, "txtNoBPB", "BP25000040", "!txtNoBPB")
        Post(page, "!gridRetur$ctl00$__lbtnAddNewRow")
        ' Posting that key into the counter field fills the item, price, factor and batch from the
        ' receipt line.
        Post(page, "Retur_AddNewRow_txtCounter", "7d7a1f3e-0b1c-4b8e-9a51-2f6c3f0e4a02", "!Retur_AddNewRow_txtCounter")
        Assert.Equal({"BLI0000002", "95,000.00", "100", "B2512C"}, {page.Field("Retur_AddNewRow_txtKodeItem"), page.Field("Retur_AddNewRow_txtharga"), page.Field("Retur_AddNewRow_txtFaktor"), page.Field("Retur_AddnewRow_txtNoBatch")})
    End Sub

    <Fact>
    Public Sub PostedCashPurchaseCannotBeVoided()
        Dim page As WebPage = WebPage.LogIn()
        PostedCashPurchase(page)
        ' Voiding a cash purchase that is already posted must be refused with the page's message.
        Post(page, "!CSSToolbar$lbtnVoid")
        Assert.Contains("Tidak dapat melakukan void transaksi karena transaksi ini sudah diposting", page.Html)
    End Sub
End Class
