Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The utilities pages driven over HTTP on the running program: closing transactions,
''' system settings, confirmations of discount and price rises, PO control, the reorder proposals
''' turned into their documents, recalculation and verification of prescriptions, with the rows of
''' the stand-in's data (section "utilities").
''' </summary>
Public Class UtilitiesTests
    ''' <summary>
    ''' Base path for every utilities page; each test appends the page's path under it, so
    ''' "Rekalkulasi/RekalkulasiRJ.aspx" becomes
    ''' /Web/secure/utilities/Rekalkulasi/RekalkulasiRJ.aspx.
    ''' </summary>
    Private Const Utl As String = "/Web/secure/utilities/"

    ''' <summary>
    ''' Every call starts from a new WebPage.LogIn result, so tests do not share the page state held
    ''' in the returned object.
    ''' </summary>
    Private Shared Function Open(ByVal path As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(path)
        Return page
    End Function

    ''' <summary>Ticks the check box of every grid row that shows one of <paramref name="texts"/>: name, "on", ...</summary>
    Private Shared Function Tick(ByVal page As WebPage, ByVal ParamArray texts() As String) As String()
        ' Fields are kept as a flat list of alternating names and values, the shape Submit takes.
        Dim fields As New List(Of String)
        ' Singleline lets a row span line breaks, and the lazy .*? ends each match at the first
        ' closing tr after its start.
        For Each row As Match In Regex.Matches(page.Html, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline)
            ' A row is ticked when any of the texts occurs anywhere in its HTML, as a substring
            ' and not as a whole cell.
            If Array.Exists(texts, Function(t) row.Value.Contains(t)) Then
                ' The check box name ends in $_chkPesan. Its grid prefix is read from the row, so
                ' the test never hard-codes control ids.
                fields.Add(Regex.Match(row.Value, "name=""([^""]*\$_chkPesan)""").Groups(1).Value)
                ' "on" is what a browser posts for a checked box that has no value attribute.
                fields.Add("on")
            End If
        Next
        ' Two matching rows give four strings, each box name followed by "on".
        Return fields.ToArray()
    End Function

    ''' <summary>Ticks rows as <see cref="Tick"/> does and posts the form with the given fields too.</summary>
    Private Shared Sub PostTicked(ByVal page As WebPage, ByVal texts() As String, ByVal ParamArray nameValues() As String)
        ' The ticked pairs come first and the caller's pairs after them, so the button or event
        ' fields travel in the same post. For example, {"PO14000002"} with "btnClosePO", "Tutup
        ' PO" posts the box of that row and then the button.
        Dim fields As New List(Of String)(Tick(page, texts))
        fields.AddRange(nameValues)
        page.Submit(fields.ToArray())
    End Sub

    <Fact>
    Public Sub TransactionsAreClosedForADateAndReopened()
        Dim page As WebPage = Open(Utl & "CloseTransaksi.aspx")
        ' Posting __EVENTTARGET txtTransaksi imitates the auto-postback of the type box. The type
        ' code PJ and the date go with it, and the page answers with the type's name.
        page.Submit("__EVENTTARGET", "txtTransaksi", "txtTransaksi", "PJ", "calProses$txtDate", "01-03-2026")
        Assert.Contains("PENJUALAN RESEP", page.Html)
        ' Processing closes PJ for that date, and the page then reports when it was processed.
        page.Submit("btnProses", "Proses")
        Assert.Contains("Pernah Di Proses Pada Tanggal", page.Html)
        ' Switching to PB on the same date shows no processed note, which shows the closing is
        ' kept per type and date.
        page.Submit("__EVENTTARGET", "txtTransaksi", "txtTransaksi", "PB", "calProses$txtDate", "01-03-2026")
        Assert.DoesNotContain("Pernah Di Proses", page.Html)
        page.Submit("__EVENTTARGET", "txtTransaksi", "txtTransaksi", "PJ", "calProses$txtDate", "01-03-2026")
        Assert.Contains("Pernah Di Proses Pada Tanggal", page.Html)
        ' Reopening last leaves PJ on that date open again for any later run.
        page.Submit("btnUnProses", "Batal Proses")
        Assert.DoesNotContain("Pernah Di Proses", page.Html)
    End Sub

    <Fact>
    Public Sub UnknownTransactionTypeShowsNoName()
        Dim page As WebPage = Open(Utl & "CloseTransaksi.aspx")
        ' PB is loaded first so the name PEMBELIAN is on the page. The assertion after XX then
        ' proves the name is cleared, not just never shown.
        page.Submit("__EVENTTARGET", "txtTransaksi", "txtTransaksi", "PB")
        page.Submit("__EVENTTARGET", "txtTransaksi", "txtTransaksi", "XX")
        Assert.DoesNotContain("PEMBELIAN", page.Html)
    End Sub

    <Fact>
    Public Sub SettingIsChangedAndReadAgain()
        Dim page As WebPage = Open(Utl & "setting_variable.aspx")
        ' The lazy match takes the first __doPostBack after the text maxitempo, which is that
        ' row's edit link. Quotes in the script are HTML-encoded as &#39;.
        Dim edit As String = Regex.Match(page.Html, "maxitempo.*?__doPostBack\(&#39;([^&]*)&#39;", RegexOptions.Singleline).Groups(1).Value
        ' Posting the edit target puts the row in edit mode, which renders the __txtNilai box and
        ' the Simpan link that are read next.
        page.Submit("__EVENTTARGET", edit)
        Dim box As String = Regex.Match(page.Html, "name=""([^""]*\$__txtNilai)""").Groups(1).Value
        ' The update target is the postback with an empty argument whose link text is Simpan.
        Dim update As String = Regex.Match(page.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Simpan").Groups(1).Value
        ' The new value and the save event go in one post, as a browser would send them.
        page.Submit(box, "25", "__EVENTTARGET", update)
        ' Opening the page anew shows the stored setting rather than the posted form. Nothing puts
        ' the earlier value back, so maxitempo stays at 25.
        page.Open(Utl & "setting_variable.aspx")
        Assert.Matches("maxitempo</span>\s*</td><td>\s*<span[^>]*>25<", page.Html)
    End Sub

    <Fact>
    Public Sub DiscountRisesAreConfirmed()
        Dim page As WebPage = Open(Utl & "KonfirmKenaikanDiskon/KonfirmasiKenaikanDiskon.aspx")
        ' Ticking both items and posting the toolbar save confirms them. Confirmed rows drop out
        ' of the list, so neither code may remain.
        PostTicked(page, {"AMO0000001", "PAR0000001"}, "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.DoesNotContain("AMO0000001", page.Html)
        Assert.DoesNotContain("PAR0000001", page.Html)
        ' The stored discount is read back through the business object. Supplier and item are set
        ' as the key before SelectOne.
        Using d As New DRAVANIX.BussinessRules.diskonSupplier()
            d.KdSupplier = "S01" : d.KdBarang = "AMO0000001"
            d.SelectOne()
            Assert.Equal(5.0, d.Diskon.Value)
        End Using
    End Sub

    <Fact>
    Public Sub PriceRisesAreConfirmed()
        Dim page As WebPage = Open(Utl & "KonfirmKenaikanHarga/KonfirmasiKenaikanHarga.aspx")
        ' Same flow as the discount page, but the confirmation is checked on the item record.
        PostTicked(page, {"AMO0000001", "PAR0000001"}, "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.DoesNotContain("AMO0000001", page.Html)
        Assert.DoesNotContain("PAR0000001", page.Html)
        Using item As New DRAVANIX.BussinessRules.inventoryItem()
            item.KdBarang = "PAR0000001"
            item.SelectOne()
            ' The expected Hargadsr and Hargadsrb values differ by a factor of 100: 450 against
            ' 45000.
            Assert.Equal(450D, item.Hargadsr.Value)
            Assert.Equal(45000D, item.Hargadsrb.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmationWithNothingTickedIsRefused()
        Dim page As WebPage = Open(Utl & "KonfirmKenaikanHarga/KonfirmasiKenaikanHarga.aspx")
        ' Saving with no box ticked keeps the page and shows the refusal message instead of
        ' confirming anything.
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Anda belum memilih Barang yang akan dikonfirmasikan kenaikan harganya", page.Html)
    End Sub

    <Fact>
    Public Sub OutstandingPOLinesAreClosed()
        Dim page As WebPage = Open(Utl & "KontrolSuratPesanan/maintsp.aspx")
        ' Precondition: the line is outstanding before it is closed.
        Assert.Contains("PO14000002", page.Html)
        ' Only the ticked PO closes. PO14000002 leaves the outstanding list, and PO14000001 must
        ' stay in it.
        PostTicked(page, {"PO14000002"}, "btnClosePO", "Tutup PO")
        Assert.DoesNotContain("PO14000002", page.Html)
        Assert.Contains("PO14000001", page.Html)
        ' Posting status C with the toolbar event lists the closed lines, where PO14000002 shows
        ' again.
        page.Submit("ddlStatusPO", "C", "__EVENTTARGET", "CSSToolbar$lbtnNew")
        Assert.Contains("PO14000002", page.Html)
    End Sub

    <Fact>
    Public Sub OutstandingPOLinesBecomeANewPO()
        Dim page As WebPage = Open(Utl & "KontrolSuratPesanan/maintsp.aspx")
        ' Outstanding lines of PO14000001 are turned into a new PO. The result names supplier S01
        ' and links the new number.
        PostTicked(page, {"PO14000001"}, "btnGeneratedPO", "Buat PO Baru")
        Assert.Matches("SupplierID: <b>S01</b> No. Bukti PO baru: <a[^>]*><B>\w+</B>", page.Html)
        ' After btnDone the source lines are no longer outstanding, so PO14000001 leaves the list.
        page.Submit("btnDone", "Selesai")
        Assert.DoesNotContain("PO14000001", page.Html)
    End Sub

    <Fact>
    Public Sub ClosingNoPOIsRefused()
        Dim page As WebPage = Open(Utl & "KontrolSuratPesanan/maintsp.aspx")
        ' Pressing Tutup PO with nothing ticked is refused with a message.
        page.Submit("btnClosePO", "Tutup PO")
        Assert.Contains("Anda belum memilih PO yang akan dibatalkan", page.Html)
    End Sub

    ''' <summary>Computes a reorder list on the page and turns the rows of the two items into its document.</summary>
    Private Shared Function Reorder(ByVal path As String, ByVal generate As String, ByVal ParamArray fields() As String) As WebPage
        Dim page As WebPage = Open(Utl & path)
        ' The extra fields, such as the user and description lists of the stock request page, are
        ' posted together with the compute button.
        Dim compute As New List(Of String)(fields)
        compute.AddRange({"btnHitungReorder", "Hitung Reorder"})
        page.Submit(compute.ToArray())
        ' generate holds "button=caption" and is split at '=': "btnGenSR=Buat Permintaan" posts
        ' btnGenSR with the value Buat Permintaan.
        PostTicked(page, {"AMO0000001", "PAR0000001"}, generate.Split("="c)(0), generate.Split("="c)(1))
        Return page
    End Function

    <Fact>
    Public Sub PurchaseReorderBecomesAPO()
        ' With the page's default warehouse and location, the new PO reports G01 - L01 and a
        ' number starting with PS.
        Dim page As WebPage = Reorder("ReOrderPO/ReOrderPO.aspx", "btnGeneratedPO=Buat PO")
        Assert.Matches("Proses Reorder PO Selesai. Kode Gudang - Kode Lokasi : <b>G01 - L01</b> No. PO baru : <a[^>]*><B>PS\d+</B>", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseReorderWithoutLocationIsRefused()
        Dim page As WebPage = Open(Utl & "ReOrderPO/ReOrderPO.aspx")
        ' A single space in ddlLokasi stands for no location chosen, and computing is then refused
        ' with a script alert.
        page.Submit("ddlLokasi", " ", "btnHitungReorder", "Hitung Reorder")
        Assert.Contains("alert('Gudang atau Lokasi harus dipilih terlebih dahulu.')", page.Html)
    End Sub

    <Fact>
    Public Sub OrderReorderBecomesPOsPerSupplier()
        Dim page As WebPage = Reorder("ReOrderPermintaanPemb/reorderPO2.aspx", "btnGeneratedPO=Buat PO")
        Assert.Matches("SupplierID: <b>S01</b> No. Bukti PO baru: <a[^>]*><B>PS\d+</B>", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseRequestReorderBecomesARequest()
        Dim page As WebPage = Reorder("ReOrderPermintaanPemb/reorderpo_StatisDinamis.aspx", "btnGeneratedPO=Buat Permintaan Pembelian")
        Assert.Matches("Proses Reorder Permintaan Selesai.*No. Permintaan Baru : <a[^>]*><B>\w+</B>", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseRequestReorderWithNothingTickedKeepsEveryRow()
        Dim page As WebPage = Open(Utl & "ReOrderPermintaanPemb/reorderpo_StatisDinamis.aspx")
        ' Generating right after computing, with no box ticked, leaves the list in place, so
        ' PAR0000001 is still shown.
        page.Submit("btnHitungReorder", "Hitung Reorder")
        page.Submit("btnGeneratedPO", "Buat Permintaan Pembelian")
        Assert.Contains(">PAR0000001<", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseReordersProposeTheBalanceInformasiItemShows()
        ' The stock is read before the pages are opened. Concatenating the Double into the pattern
        ' uses its current-culture text, which the page must render the same way.
        Dim stock As Double = WebPage.Stock("AMO0000001", "G01")
        ' Reorder point 20/200 is added for an item with no stock in G01. Try/Finally removes it
        ' again so later tests do not see it.
        Dim rop As WebPage = AddReorderPoint("QNN0000511", 20, 200)
        Try
            For Each path As String In {"ReOrderPO/ReOrderPO.aspx", "ReOrderPermintaanPemb/reorderPO2.aspx", "ReOrderPermintaanPemb/reorderpo_StatisDinamis.aspx"}
                Dim page As WebPage = Open(Utl & path)
                page.Submit("btnHitungReorder", "Hitung Reorder")
                ' Index 0 means AMO0000001 is the first row. Both balances shown, separated by " /
                ' ", must equal the stock read above.
                Assert.Matches("(?s)>AMO0000001<.*?_lblSaldo_0"">" & stock & "</span> / <[^>]*_lblSaldoAll_0"">" & stock & "<", page.Html)
                ' The new item shows balance 0, and the first text input after it proposes 2.
                Assert.Matches("(?s)>QNN0000511<.*?_lblSaldo_\d+"">0</span>.*?<input type=""text"" value=""2""", page.Html)
            Next
        Finally
            ' The ROP list is refreshed before the row is looked up in gridROP and its delete
            ' image clicked.
            rop.Submit("__EVENTTARGET", "lBtnLihatData")
            MasterDataTests.ClickImage(rop, MasterDataTests.RowOf(rop, "gridROP", "QNN0000511") & "$__ibtnDelete")
        End Try
    End Sub

    ''' <summary>Adds the item's reorder point at G01/L01 on rop.aspx and returns that page.</summary>
    Private Shared Function AddReorderPoint(ByVal item As String, ByVal min As Double, ByVal max As Double) As WebPage
        ' The query string selects warehouse G01 and location L01 for the new reorder point.
        Dim rop As WebPage = Open("/Web/secure/master/ROP/rop.aspx?g=G01&l=L01")
        rop.Submit("__EVENTTARGET", "lBtnAddNewRow")
        ' The item code goes in by its own auto-postback before saving, so the page has the item
        ' when Simpan is posted.
        rop.Submit("__EVENTTARGET", "ROP_AddNewRow_txtKodeBarang", "ROP_AddNewRow_txtKodeBarang", item)
        ' CStr formats min and max with the current culture.
        rop.Submit("ROP_AddNewRow_txtStockMin", CStr(min), "ROP_AddNewRow_txtStockMax", CStr(max), "ROP_btnAddNewRow", "Simpan")
        ' The page is returned so the caller can delete the row later.
        Return rop
    End Function

    <Fact>
    Public Sub StoreReorderBecomesAStockRequest()
        ' ddlPemakai APT and ddlDeskripsi RUT are posted along with the compute button.
        Dim page As WebPage = Reorder("ReOrderSR/ReOrderSR.aspx", "btnGenSR=Buat Permintaan", "ddlPemakai", "APT", "ddlDeskripsi", "RUT")
        Assert.Matches("Proses ReOrder Permintaan Barang berhasil. No. Permintaan baru : <a[^>]*><B>\w+</B>", page.Html)
    End Sub

    <Fact>
    Public Sub StoreReorderWithAnEmptyQuantityIsRefused()
        Dim page As WebPage = Open(Utl & "ReOrderSR/ReOrderSR.aspx")
        page.Submit("ddlPemakai", "APT", "ddlDeskripsi", "RUT", "btnHitungReorder", "Hitung Reorder")
        ' The quantity box of the grid's first data row is posted empty together with the generate
        ' button, and the page refuses it with an alert.
        PostTicked(page, {"AMO0000001"}, "grdROP$ctl01$_txtQtyMinta", "", "btnGenSR", "Buat Permintaan")
        Assert.Contains("alert('Jumlah permintaan tidak valid.')", page.Html)
    End Sub

    <Fact>
    Public Sub StoreReorderProposesAnItemOnceItsStockIsUnderItsReorderPoint()
        Dim stock As Double = WebPage.Stock("VTC0000703", "G01")
        Dim page As WebPage = Open(Utl & "ReOrderSR/ReOrderSR.aspx")
        page.Submit("btnHitungReorder", "Hitung Reorder")
        ' Before any reorder point exists, the item is not proposed.
        Assert.DoesNotContain(">VTC0000703<", page.Html)
        ' Setting the minimum one above stock puts the stock under it. With stock 30, the minimum
        ' is 31 and the maximum 130, so the proposal is 130 - 30 = 100.
        AddReorderPoint("VTC0000703", stock + 1, stock + 100)
        ' The page opened before the reorder point was added is simply computed again.
        page.Submit("btnHitungReorder", "Hitung Reorder")
        Assert.Matches("(?s)>VTC0000703</td>.*?<td>" & stock & "</td><td>[\d.]+</td><td><input type=""text"" value=""100""", page.Html)
    End Sub

    <Fact>
    Public Sub DistributionReorderBecomesADistribution()
        Dim page As WebPage = Open(Utl & "ReOrderDist/reorderdistribusi.aspx")
        ' The destination warehouse G14 is chosen by its auto-postback before computing, so source
        ' and destination differ.
        page.Submit("__EVENTTARGET", "ddlKeGudang", "ddlKeGudang", "G14")
        page.Submit("btnHitungReorder", "Hitung Reorder")
        PostTicked(page, {"AMO0000001", "PAR0000001"}, "btnGenDistribusi", "Buat Distribusi")
        Dim number As String = Regex.Match(page.Html, "Proses ReOrder Distribusi berhasil. No. Distribusi baru : <a[^>]*><B>(\w+)</B>").Groups(1).Value
        ' The detail URL is taken from the page's own script and the new number is appended. The
        ' opened distribution must show that same number.
        page.Open(Regex.Match(page.Html, "var url = '(/Web/secure/transaksi/Farmasi/DistribusiBarang/Distribusi\.aspx\?id=)'").Groups(1).Value & number)
        Assert.Equal(number, page.Field("txtNodistribusi"))
    End Sub

    <Fact>
    Public Sub DistributionWithinOneWarehouseIsRefused()
        ' The destination list is left as first rendered, and generating is refused because source
        ' and destination are the same warehouse.
        Dim page As WebPage = Reorder("ReOrderDist/reorderdistribusi.aspx", "btnGenDistribusi=Buat Distribusi")
        Assert.Contains("Gudang tidak boleh sama.", page.Html)
    End Sub

    ''' <summary>Recalculates both prescriptions of a registration and opens the detail of one of them from its row.</summary>
    Private Shared Function Recalculate(ByVal page As String, ByVal noreg As String, ByVal noresep As String) As WebPage
        Dim p As WebPage = Open(Utl & "Rekalkulasi/" & page)
        ' Entering the registration by auto-postback lists its prescriptions.
        p.Submit("__EVENTTARGET", "txtNoRegistrasi", "txtNoRegistrasi", noreg)
        ' The tick text is the registration's first two characters plus "14R": "RI14-0001" gives
        ' "RI14R", which ticks every row holding a prescription number with that prefix.
        PostTicked(p, {noreg.Substring(0, 2) & "14R"}, "btnProses", "Proses Rekalkulasi")
        Assert.Contains("Rekalkulasi selesai.", p.Html)
        ' The tempered (?:(?!</tr>).)* stops the match from starting in an earlier row, so it
        ' holds only the row containing noresep.
        Dim row As String = Regex.Match(p.Html, "<tr[^>]*>(?:(?!</tr>).)*" & noresep & ".*?</tr>", RegexOptions.Singleline).Value
        p.Submit("__EVENTTARGET", Regex.Match(row, "__doPostBack\(&#39;([^&]*__lbtnResepDt)&#39;").Groups(1).Value)
        ' The detail link answers with a script calling window.open. Its URL is opened in the same
        ' page object.
        p.Open(Regex.Match(p.Html, "window.open\('([^']*)'").Groups(1).Value)
        Return p
    End Function

    <Fact>
    Public Sub OutpatientPrescriptionsAreRecalculated()
        Dim page As WebPage = Recalculate("RekalkulasiRJ.aspx", "RJ14-0001", "RJ14R00001")
        Assert.Contains("Rina Utami", page.Html)
        ' Totals are rendered with a thousands separator and two decimals, as in 9,000.00.
        Assert.Matches("value=""9,000.00""[^>]*name=""lblTotal""", page.Html)
    End Sub

    <Fact>
    Public Sub EmergencyPrescriptionsAreRecalculated()
        Dim page As WebPage = Recalculate("RekalkulasiRD.aspx", "RD14-0001", "RD14R00002")
        Assert.Matches("value=""5,000.00""[^>]*name=""lblTotal""", page.Html)
    End Sub

    <Fact>
    Public Sub InpatientPrescriptionsAndTheirReturnAreRecalculated()
        Dim page As WebPage = Recalculate("RekalkulasiRI.aspx", "RI14-0001", "RI14R00002")
        Assert.Matches("value=""5,000.00""[^>]*name=""lblTotal""", page.Html)
        ' The return of the same registration is recalculated too, giving 1,800.00.
        page.Open(Utl & "VerifikasiResepRI/InfoRetur.aspx?nr=RI14B00001")
        Assert.Matches("value=""1,800.00""[^>]*name=""lblTotal""", page.Html)
    End Sub

    <Fact>
    Public Sub AReturnLineWithoutItsPrescriptionLineKeepsItsAmount()
        Dim page As WebPage = Recalculate("RekalkulasiRI.aspx", "RI14-0001", "RI14R00002")
        page.Open(Utl & "VerifikasiResepRI/InfoRetur.aspx?nr=RI14B00002")
        ' RI14B00002 keeps 1,600.00 after the recalculation.
        Assert.Matches("value=""1,600.00""[^>]*name=""lblTotal""", page.Html)
    End Sub

    <Fact>
    Public Sub SortingAPrescriptionKeepsItsLinesWhileAnotherWindowShowsAReturn()
        Dim page As WebPage = Open(Utl & "VerifikasiResepRI/InfoResep.aspx?nr=RI14R00002")
        ' The HTML and URL are saved so this window can be restored after another page is opened
        ' in the same session.
        Dim firstWindow As String = page.Html, firstUrl As String = page.Url
        page.Open(Utl & "VerifikasiResepRI/InfoRetur.aspx?nr=RI14B00001")
        ' Restoring the first window's HTML and URL makes the next post come from the prescription
        ' page while the session last served the return.
        page.Html = firstWindow : page.Url = firstUrl
        ' The grid header sort must still show this prescription's lines: PAR0000001 is present
        ' and AMO0000001 is absent.
        page.Submit("__EVENTTARGET", "gridResep$ctl00$ctl00")
        Assert.Contains(">PAR0000001<", page.Html)
        Assert.DoesNotContain(">AMO0000001<", page.Html)
    End Sub

    <Fact>
    Public Sub UnknownRegistrationClearsThePatient()
        Dim page As WebPage = Open(Utl & "Rekalkulasi/RekalkulasiRJ.aspx")
        page.Submit("__EVENTTARGET", "txtNoRegistrasi", "txtNoRegistrasi", "RJ14-0001")
        ' A known registration is loaded first, so the unknown one has to clear both the patient
        ' name and the prescription list.
        page.Submit("__EVENTTARGET", "txtNoRegistrasi", "txtNoRegistrasi", "RJ14-9999")
        Assert.DoesNotContain("Rina Utami", page.Html)
        Assert.DoesNotContain("RJ14R00001", page.Html)
    End Sub

    <Fact>
    Public Sub InpatientPrescriptionsAndReturnsAreVerified()
        Dim page As WebPage = Open(Utl & "VerifikasiResepRI/Verifikasi.aspx")
        ' The range 1 to 5 March leaves RI14B00001 out.
        page.Submit("caltglawal$txtDate", "01-03-2026", "caltglakhir$txtDate", "05-03-2026", "__EVENTTARGET", "lBtnRefresh")
        Assert.DoesNotContain("RI14B00001", page.Html)
        ' Extending the end to 6 March brings it in, and then all three documents are ticked and
        ' verified.
        page.Submit("caltglakhir$txtDate", "06-03-2026", "__EVENTTARGET", "lBtnRefresh")
        PostTicked(page, {"RI14R00001", "RI14R00002", "RI14B00001"}, "btnProses", "Verifikasi")
        ' The prefix RI14R0000 covers both prescriptions, so neither may stay in the list.
        Assert.DoesNotContain("RI14R0000", page.Html)
        Assert.DoesNotContain("RI14B00001", page.Html)
        ' Choosing option 1 in ddlpilihan lists the documents that were just verified.
        page.Submit("__EVENTTARGET", "ddlpilihan", "ddlpilihan", "1")
        Assert.Contains("RI14R00002", page.Html)
        Assert.Contains("RI14B00001", page.Html)
    End Sub
End Class
