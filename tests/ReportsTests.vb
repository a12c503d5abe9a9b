Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Reports and information pages, on the stand-in's data of their section: two reports of the
''' report explorer are opened with chosen filters, the medicine card prints the two lines of RI15-0001,
''' the price and stock pages show the items VIT0000151/152 and recompute their stock cost, the queue board
''' shows waiting and done prescriptions and the status board moves one to done; an unknown prescription
''' and an unknown item are refused.
''' </summary>
Public Class ReportsTests
    ''' <summary>
    ''' Page paths used by several tests. OpenFromMenu requires each to be reachable from the main
    ''' menu.
    ''' </summary>
    Private Const Card As String = "/Web/secure/transaksi/Pelayanan/Cetak/KartuObatRawatInap.aspx"
    Private Const PriceRJ As String = "/Web/secure/transaksi/Farmasi/Informasi/InformasiHargaRJ/InformasiHargaRJ.aspx"
    Private Const ItemInfo As String = "/Web/secure/transaksi/Farmasi/Informasi/InformasiItem/InformasiItem.aspx"

    ''' <summary>Logs in as admin and opens the page from the menu of Main.aspx (menu links climb out
    ''' of /Web/secure/ for the pages that live elsewhere).</summary>
    Private Shared Function OpenFromMenu(ByVal path As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        ' The menu is searched for an href under /Web/secure/ ending in the page's file name, for
        ' example "Reports.aspx" for the report explorer. The name is regex-escaped because of its
        ' dot.
        Dim href As Match = Regex.Match(page.Html, "href=""(/Web/secure/[^""]*/" & Regex.Escape(path.Substring(path.LastIndexOf("/"c) + 1)) & ")""")
        Assert.True(href.Success, path & " is not in the menu")
        ' Resolving the href against the site collapses ".." segments, so a menu link that climbs
        ' out of /Web/secure/ must land exactly on the requested path.
        Assert.Equal(path, New Uri(New Uri(WebPage.Site), href.Groups(1).Value).AbsolutePath)
        page.Open(href.Groups(1).Value)
        Assert.Equal(Net.HttpStatusCode.OK, page.Status)
        Return page
    End Function

    ''' <summary>The postback link of the row of the grid that shows text.</summary>
    Private Shared Function RowLink(ByVal page As WebPage, ByVal grid As String, ByVal text As String) As String
        ' The search starts at the grid's id and uses a tempered pattern so that a match stays
        ' inside one row whose cell text is exactly text. Singleline lets "." cross line breaks.
        ' If the grid id is absent, IndexOf gives -1 and Substring throws
        ' ArgumentOutOfRangeException.
        Dim row As String = Regex.Match(page.Html.Substring(page.Html.IndexOf("id=""" & grid & """")), "<tr[^>]*>(?:(?!</tr>).)*>" & Regex.Escape(text) & "<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
        ' Returns the row's first postback target that begins with the grid's name (apostrophes
        ' appear as &#39;), or "" when the row has none.
        Return Regex.Match(row, "__doPostBack\(&#39;(" & grid & "\$[^&]*)&#39;").Groups(1).Value
    End Function

    ''' <summary>Follows the grid's next-page link (10 rows a page) until the page shows the text.</summary>
    Private Shared Sub PageUntil(ByVal page As WebPage, ByVal grid As String, ByVal text As String)
        ' The "x" seed only lets the loop start. It ends once the text appears or no next-page
        ' link is left.
        Dim nextPage As String = "x"
        Do Until page.Html.Contains(text) OrElse nextPage = ""
            ' The next-page link is the one whose anchor text is "&gt;" and whose postback
            ' argument is empty.
            nextPage = Regex.Match(page.Html, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">&gt;<").Groups(1).Value
            If nextPage <> "" Then page.Submit("__EVENTTARGET", nextPage)
        Loop
    End Sub

    ''' <summary>The postback link of the letter of the search list.</summary>
    Private Shared Function Letter(ByVal page As WebPage, ByVal text As String) As String
        ' Returns "" when no letter link has exactly that text.
        Return Regex.Match(page.Html, "__doPostBack\(&#39;(listSearch\$[^&]*)&#39;,&#39;&#39;\)"">" & text & "</a>").Groups(1).Value
    End Function

    Private Shared Function ReportLink(ByVal page As WebPage, ByVal caption As String) As String
        ' The href is entity-decoded so "&amp;" between report parameters becomes "&" before the
        ' page is opened.
        Return Net.WebUtility.HtmlDecode(Regex.Match(page.Html, "href=""([^""]*Reports\.aspx\?[^""]*)""[^>]*>" & caption & "<").Groups(1).Value)
    End Function

    Private Shared Function Opened(ByVal page As WebPage) As String
        ' Returns the first window.open target in the page, or "" when the page opens none.
        Return Regex.Match(page.Html, "window\.open\('([^']*)'").Groups(1).Value
    End Function

    <Fact>
    Public Sub ReportOpensTheHostPageWithTheChosenFiltersAndNamesTheCompany()
        Dim page As WebPage = OpenFromMenu("/Web/Reports.aspx")
        Assert.DoesNotContain("Laporan Belum Terbit", page.Html)
        page.Open(ReportLink(page, "Laporan Mutasi Item"))
        ' The same filters are posted with both postbacks, so the print request carries the values
        ' the institution lookup used.
        Dim filters() As String = {"txtItemMulai", "VIT0000151", "txtItemSampai", "VIT0000152", "txtUser", "admin",
                                   "calStart2$txtDate", "01-11-2026", "calEnd2$txtDate", "30-11-2026", "txtInstansiAwal", "INS15"}
        page.PostBack(filters.Concat({"__EVENTTARGET", "txtInstansiAwal"}).ToArray())
        Assert.Contains(">PT Asuransi Lima Belas<", page.Html)
        page.PostBack(filters.Concat({"__EVENTTARGET", "CSSToolbar$lbtnPrint"}).ToArray())
        ' Day-month-year dates typed in the calendars reach the report's query as month/day/year.
        ' The institution filter is not in the query.
        Assert.EndsWith("/reports/fm_/asp/LapMutasiItem.asp?tl2=11/01/2026&tr2=11/30/2026&il=VIT0000151&ir=VIT0000152&usr=admin", Opened(page))
    End Sub

    <Fact>
    Public Sub ReportGetsAFilterCodeWithAnAmpersandWhole()
        Dim page As WebPage = OpenFromMenu("/Web/Reports.aspx")
        page.Open(ReportLink(page, "Laporan Mutasi Item"))
        page.PostBack("txtItemMulai", "VIT&0151", "txtItemSampai", "VIT0000152", "txtUser", "admin", "calStart2$txtDate", "01-11-2026",
                      "calEnd2$txtDate", "30-11-2026", "__EVENTTARGET", "CSSToolbar$lbtnPrint")
        ' An ampersand in the item code is percent-encoded as %26, so the report receives
        ' "VIT&0151" whole and not split into two parameters.
        Assert.EndsWith("&il=VIT%260151&ir=VIT0000152&usr=admin", Opened(page))
    End Sub

    <Fact>
    Public Sub CrystalReportOpensThePreviewWithTheChosenWarehouseAndLocation()
        Dim page As WebPage = OpenFromMenu("/Web/Reports.aspx")
        page.Open(ReportLink(page, "Laporan Stok per Lokasi"))
        Dim filters() As String = {"calStart$txtDate", "01-11-2026", "calEnd$txtDate", "30-11-2026", "ddlKdGudangCR", "G15"}
        ' The warehouse list's own postback fills the location list with that warehouse's
        ' locations.
        page.PostBack(filters.Concat({"__EVENTTARGET", "ddlKdGudangCR"}).ToArray())
        Assert.Matches("<option value=""L15A"">Rak Obat 15A</option>\s*<option value=""L15B"">Rak Obat 15B</option>", page.Html)
        page.PostBack(filters.Concat({"ddlLokasiCR", "L15B", "__EVENTTARGET", "CSSToolbar$lbtnPrint"}).ToArray())
        ' The URL is decoded before comparison. par lists the two dates, the warehouse and the
        ' location, each quoted, in that order.
        Assert.EndsWith("/reports/pharmacy/PrintPreview.aspx?rpt=89515&par='11/01/2026','11/30/2026','G15','L15B'", Net.WebUtility.UrlDecode(Opened(page)))
    End Sub

    <Fact>
    Public Sub MedicineCardPrintsTheTwoLinesOfThePrescription()
        Dim page As WebPage = OpenFromMenu(Card)
        ' The registration number's change postback fills the patient's data.
        page.PostBack("__EVENTTARGET", "txtNoRegistrasi", "txtNoRegistrasi", "RI15-REG01")
        Assert.Contains("Rahmat Hidayat", page.Html)
        page.PostBack("txtNoRegistrasi", "RI15-REG01", "txtNoResep", "RI15-0001", "btnCetak", "Cetak")
        Assert.Contains("KARTU OBAT RAWAT INAP", page.Html)
        Assert.Contains("Hal : 1""", page.Html)
        Assert.Contains("Kelas         : Kelas 1""", page.Html)
        ' The card is emitted as quoted PrintString lines. " +" allows the column padding between
        ' fields.
        Assert.Matches("PrintString ""RI15-0001 +21-11-2026 VITAMIN C 500 TAB15 +3X1 +6 +9,000", page.Html)
        Assert.Matches("PrintString "" +VITAMIN B KOMPLEKS 15 +2X1 +2 +5,200", page.Html)
    End Sub

    <Fact>
    Public Sub MedicineCardOfAnUnknownPrescriptionIsRefused()
        Dim page As WebPage = OpenFromMenu(Card)
        page.PostBack("__EVENTTARGET", "txtNoRegistrasi", "txtNoRegistrasi", "RI15-REG01")
        page.PostBack("txtNoRegistrasi", "RI15-REG01", "txtNoResep", "XX15-9999", "btnCetak", "Cetak")
        ' An unknown prescription number yields the alert and no card title.
        Assert.Contains("alert('Maaf, Resep Belum Di Posting')", page.Html)
        Assert.DoesNotContain("KARTU OBAT RAWAT INAP", page.Html)
    End Sub

    <Fact>
    Public Sub PriceInformationShowsTheCashAndCreditPricesOfTheItemsOfALetter()
        Dim page As WebPage = OpenFromMenu("/Web/InformasiHarga.aspx")
        page.PostBack("__EVENTTARGET", Letter(page, "V"))
        Assert.Matches(">VIT0000151</td><td>VITAMIN C 500 TAB15</td><td>TAB</td><td>[^<]*</td><td>1,320.00</td><td>1,320.00<", page.Html)
        Assert.Matches(">VIT0000152</td><td>VITAMIN B KOMPLEKS 15</td><td>TAB</td><td>[^<]*</td><td>5,000.00</td><td>5,000.00<", page.Html)
    End Sub

    <Fact>
    Public Sub PriceInformationGivesAPriceOutsideTheItemsBandsNoMarkup()
        ' WX32 SIRUP B's band code MU32 ends at 1,000, below its 2,200 with VAT; the item before it costs 1,320.
        Dim page As WebPage = OpenFromMenu("/Web/InformasiHarga.aspx")
        page.PostBack("__EVENTTARGET", Letter(page, "W"))
        Assert.Matches(">SRP0003201</td><td>WX32 SIRUP A</td><td>BTL</td><td>[^<]*</td><td>1,320.00</td><td>1,320.00<", page.Html)
        Assert.Matches(">SRP0003202</td><td>WX32 SIRUP B</td><td>BTL</td><td>[^<]*</td><td>2,200.00</td><td>2,200.00<", page.Html)
    End Sub

    <Fact>
    Public Sub InpatientPriceInformationShowsAPriceColumnPerRoomClass()
        Dim page As WebPage = OpenFromMenu("/Web/InformasiHargaRI.aspx")
        page.PostBack("__EVENTTARGET", Letter(page, "V"))
        ' The header row ends with the outpatient, VIP 15 and Kelas 15 columns.
        Assert.Matches("<tr>\s*<td>kode</td><td>nama</td><td>satuan</td><td>hna\+ppn</td><td>[^<]*</td>.*>Rawat Jalan</td><td>VIP 15</td><td>Kelas 15</td>", page.Html)
        Assert.Matches(">VIT0000151</td><td>VITAMIN C 500 TAB15</td><td>TAB</td><td>1100.00</td>.*<td>1100.00</td><td>1430.00</td><td>1210.00<", page.Html)
        Assert.Matches(">VIT0000152</td><td>VITAMIN B KOMPLEKS 15</td><td>TAB</td><td>2200.00</td>.*<td>2200.00</td><td>2860.00</td><td>2420.00<", page.Html)
    End Sub

    <Fact>
    Public Sub OutpatientPriceInformationShowsAnItemAndTheItemsOfALetter()
        Dim page As WebPage = OpenFromMenu(PriceRJ)
        Assert.Contains("<option selected=""selected"" value=""RJ"">", page.Html)
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", "VIT0000152", "ddlKelas", "RJ")
        Assert.Contains(">VITAMIN B KOMPLEKS 15<", page.Html)
        ' The value attribute precedes name in the rendered input tag, so the regex looks for
        ' value first.
        Assert.Matches("value=""2,600.00""[^>]*name=""txtRJ""", page.Html)
        page.PostBack("__EVENTTARGET", Letter(page, "V"), "ddlKelas", "RJ")
        ' Both outpatient prices are 400 above the base column: 1100 → 1,500 and 2200 → 2,600.
        Assert.Matches(">VIT0000151</td><td>VITAMIN C 500 TAB15</td><td>TAB</td><td>1100.00</td><td>1,500.00<", page.Html)
        Assert.Matches(">VIT0000152</td><td>VITAMIN B KOMPLEKS 15</td><td>TAB</td><td>2200.00</td><td>2,600.00<", page.Html)
    End Sub

    <Fact>
    Public Sub OutpatientPriceOfAnUnknownItemIsZero()
        Dim page As WebPage = OpenFromMenu(PriceRJ)
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", "XXX0009999", "ddlKelas", "RJ")
        ' An unknown item is answered with 0.00 prices, not an error.
        Assert.Matches("value=""0.00""[^>]*name=""txtHna""", page.Html)
        Assert.Matches("value=""0.00""[^>]*name=""txtRJ""", page.Html)
    End Sub

    <Fact>
    Public Sub ItemInformationShowsTheStockAndTheRecomputedStockCost()
        ' Hitung HPR is pressed first, so the stock cost read below is the recomputed one.
        OpenFromMenu("/Web/InformasiHarga.aspx").PostBack("btnCountHpr", "Hitung HPR")
        Dim page As WebPage = OpenFromMenu(ItemInfo)
        page.Submit("__EVENTTARGET", "txtKdGudangA", "txtKdGudangA", "G15")
        Assert.Contains("value=""Gudang Laporan 15""", page.Html)
        ' With L15B chosen in ddlLokasiB, rows from both L15A and L15B appear.
        page.Submit("btnQuery", "Tampilkan", "ddlLokasiB", "L15B")
        Assert.Contains(">G15</td><td>L15A</td><td>VIT0000151</td><td>VITAMIN C 500 TAB15</td><td>TAB</td><td>120</td><td>1,050.00<", page.Html)
        Assert.Contains(">G15</td><td>L15B</td><td>VIT0000152</td><td>VITAMIN B KOMPLEKS 15</td><td>TAB</td><td>80</td><td>2,000.00<", page.Html)
        page.Submit("btnQuery", "Tampilkan", "txtKdBarangA", "VIT0000152", "txtKdBarangB", "VIT0000152")
        ' Narrowing the item range to one code leaves exactly one warehouse/location row.
        Assert.Equal(1, Regex.Matches(page.Html, "<td>G\w+</td><td>L\w+</td>").Count)
    End Sub

    <Fact>
    Public Sub QueueBoardShowsTodaysWaitingAndDonePrescriptions()
        Dim sale As WebPage = WebPage.LogIn()
        sale.Open("/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nb=RJ7-B0001&nt=&no=&kl=FAR&nr=RJ7-0001")
        sale.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        sale.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "PCT0000701")
        sale.Submit("AddNewRow_txtJumlahObat", "1", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        ' The saved prescription number is kept because the sale page is reused for a second
        ' prescription.
        Dim noResep As String = sale.Field("txtNoResep")
        sale.Open("/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObat/resepBebas.aspx")
        sale.Submit("__EVENTTARGET", Regex.Match(sale.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
        sale.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "I9OBAT1")
        sale.Submit("AddNewRow_txtJumlahObat", "1", "btnAddNewRow", "Simpan Item")
        Dim page As WebPage = OpenFromMenu("/InformasiResep.aspx")
        Assert.Contains(">RS DRAVANIX<", page.Html)
        ' The part before the "Resep Selesai" heading holds the waiting list, so the new
        ' prescription must show there with type RJ.
        Assert.Contains(">" & noResep & "</td><td>RJ</td>", page.Html.Substring(0, page.Html.IndexOf("Resep Selesai")))
        Assert.DoesNotContain(">RJ15-0002<", page.Html)
        ' The board is paged through, ten rows at a time, until the second prescription shows. The
        ' sale page still holds that prescription's number.
        PageUntil(page, "gridOnProgressedResep", ">" & sale.Field("txtNoResep") & "<")
        Assert.Contains(">" & sale.Field("txtNoResep") & "</td><td>FM</td>", page.Html.Substring(0, page.Html.IndexOf("Resep Selesai")))
        Dim board As WebPage = OpenFromMenu("/status_resep.aspx")
        ' The first click moves the prescription from approved to in progress, and the second
        ' moves it to done.
        board.Submit("__EVENTTARGET", RowLink(board, "gridApprovedResep", noResep))
        board.Submit("__EVENTTARGET", RowLink(board, "gridOnProgressedResep", noResep))
        page = OpenFromMenu("/InformasiResep.aspx")
        ' After the two clicks, the prescription is found after the "Resep Selesai" heading.
        Assert.Contains(">" & noResep & "</td><td>RJ</td>", page.Html.Substring(page.Html.IndexOf("Resep Selesai")))
    End Sub

    <Fact>
    Public Sub StatusBoardMovesAPrescriptionFromProcessToDone()
        Dim sale As WebPage = WebPage.LogIn()
        sale.Open("/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=RI8-REG01&nb=&no=&kl=&nt=&app=RI_")
        sale.Submit("__EVENTTARGET", Regex.Match(sale.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
        sale.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "CFT0000801")
        sale.Submit("AddNewRow_txtJumlahObat", "1", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        Dim page As WebPage = OpenFromMenu("/status_resep.aspx")
        Assert.DoesNotContain(">RJ15-0001<", page.Html)
        ' The board is refreshed for inpatient prescriptions only, so the new RI prescription can
        ' be picked.
        page.Submit("ddlAsalPasien", "RI", "__EVENTTARGET", "lbtnRefreshResep")
        page.Submit("__EVENTTARGET", RowLink(page, "gridApprovedResep", sale.Field("txtNoResep")))
        page.Submit("__EVENTTARGET", RowLink(page, "gridOnProgressedResep", sale.Field("txtNoResep")))
        ' Done rows wrap their cells in spans, unlike the queue board.
        Assert.Matches(">" & sale.Field("txtNoResep") & "</span></td><td><span[^>]*>RI<", page.Html.Substring(page.Html.IndexOf("Resep Selesai")))
        ' With another date chosen, RJ15-0001 is still not listed under RI.
        page.Submit("calTglResep$txtDate", "01-12-2026", "ddlAsalPasien", "RI", "__EVENTTARGET", "lbtnRefreshResep")
        Assert.DoesNotContain(">RJ15-0001<", page.Html)
        page.Submit("ddlAsalPasien", "RJ", "__EVENTTARGET", "lbtnRefreshResep")
        page.Submit("__EVENTTARGET", RowLink(page, "gridApprovedResep", "RJ15-0001"))
        page.Submit("__EVENTTARGET", RowLink(page, "gridOnProgressedResep", "RJ15-0001"))
        Dim done As String = page.Html.Substring(page.Html.IndexOf("Resep Selesai"))
        Assert.Contains(">RJ15-0001</span>", done)
        ' RJ15-0001 is checked to be absent from everything before the done part, so it left the
        ' other lists.
        Assert.DoesNotContain(">RJ15-0001</span>", page.Html.Substring(0, page.Html.Length - done.Length))
    End Sub
End Class
