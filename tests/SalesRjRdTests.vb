Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports DRAVANIX.Common
Imports Xunit

''' <summary>
''' Outpatient (RJ) and emergency (RD) prescription sales: the pickers open the sale pages
''' with a registration; on reseprj and reseprd lines are added, one is voided, the prescription is
''' saved, posted, read back and unposted, an unknown item is refused, and the labels reach the spool file.
''' </summary>
Public Class SalesRjRdTests
    ''' <summary>
    ''' Folder prefixes of the two sale areas; the shared helpers take the full folder-and-page
    ''' path, so the same steps run against reseprj.aspx and reseprd.aspx.
    ''' </summary>
    Private Const RJ As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/"
    Private Const RD As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/"

    ''' <summary>
    ''' Finds the first input tag whose id is exactly the given one and returns its HTML-decoded
    ''' value attribute. A missing tag or attribute gives an empty string rather than an error;
    ''' value="A&amp;amp;B" comes back as A&amp;B.
    ''' </summary>
    Private Shared Function Value(ByVal page As WebPage, ByVal id As String) As String
        Dim tag As String = Regex.Match(page.Html, "<input[^>]*\sid=""" & id & """[^>]*>").Value
        Return Net.WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>Opens the sale page of a registration as its picker's row does.</summary>
    Private Shared Function OpenSale(ByVal folderAndPage As String, ByVal noBukti As String, ByVal noReg As String) As WebPage
        ' Each call logs on afresh, so every test works in its own session and its sale state does
        ' not carry into another test.
        Dim page As WebPage = WebPage.LogIn()
        ' The query carries the five parameters a picker row passes (nb, nt, no, kl, nr). Only the
        ' evidence number, the fixed value FAR for kl and the registration are filled.
        page.Open(folderAndPage & "?nb=" & noBukti & "&nt=&no=&kl=FAR&nr=" & noReg)
        Return page
    End Function

    Private Shared Sub AddLine(ByVal page As WebPage, ByVal code As String, ByVal quantity As String)
        ' Three postbacks in the order a user takes them: open the add-row panel, post the item
        ' code as the event target so the page looks the item up, then post the quantity, the
        ' fixed usage rule 3X1 and the save button together.
        page.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", code)
        page.Submit("AddNewRow_txtJumlahObat", quantity, "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
    End Sub

    Private Shared Function ItemCodes(ByVal page As WebPage) As List(Of String)
        Dim codes As New List(Of String)
        ' Collects the item-code label text of each gridResep row in page order, so the assertions
        ' check order as well as content; a grid with no lines gives an empty list.
        For Each m As Match In Regex.Matches(page.Html, "id=""gridResep_ctl\d+__lblKodeItem[^""]*"">([^<]*)<")
            codes.Add(m.Groups(1).Value)
        Next
        Return codes
    End Function

    ''' <summary>Two lines and a third that is voided; saved, posted, opened again by its number, unposted.</summary>
    Private Shared Sub SellPostAndReadBack(ByVal folderAndPage As String, ByVal noBukti As String, ByVal noReg As String, ByVal total As String)
        Dim page As WebPage = OpenSale(folderAndPage, noBukti, noReg)
        AddLine(page, "PCT0000701", "10")
        AddLine(page, "AMX0000702", "6")
        ' This third line exists only to be voided below.
        AddLine(page, "VTC0000703", "4")
        ' The prescription number is read from the page now and is later used on its own to reopen
        ' the saved sale.
        Dim noResep As String = Value(page, "txtNoResep")
        Assert.Equal({"PCT0000701", "AMX0000702", "VTC0000703"}, ItemCodes(page))
        ' The delete button of row ctl03 is an image button, so its click is posted as .x/.y
        ' coordinates; the next assertion shows that this row is the third line, VTC0000703.
        page.Submit("gridResep$ctl03$__ibtnDelete.x", "1", "gridResep$ctl03$__ibtnDelete.y", "1")
        Assert.Equal({"PCT0000701", "AMX0000702"}, ItemCodes(page))
        ' The stock is taken after the lines are added and before posting, so only posting and
        ' unposting are measured: a stock of 500 must read 490 after posting and 500 again after
        ' unposting.
        Dim before As Double = WebPage.Stock("PCT0000701", "G01")
        ' Done, then save, then approve. Approving posts the sale, which takes the 10 units of
        ' PCT0000701 out of G01.
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnSave")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.Equal(before - 10, WebPage.Stock("PCT0000701", "G01"))

        ' A new session reopens the sale with only nt set to the prescription number, so what
        ' follows is read from the saved record and not from the first session's page.
        Dim again As WebPage = WebPage.LogIn()
        again.Open(folderAndPage & "?nb=&nt=" & noResep & "&no=&kl=&nr=")
        Assert.Equal(noResep, Value(again, "txtNoResep"))
        ' A posting checkbox rendered as checked is the page's sign that the prescription is
        ' posted.
        Assert.Contains("checked=""checked""", Regex.Match(again.Html, "<input id=""chkPosting""[^>]*>").Value)
        Assert.Equal({"PCT0000701", "AMX0000702"}, ItemCodes(again))
        Assert.Equal(total, Value(again, "lblTotal"))
        ' Voiding unposts the sale: the checkbox clears and the stock returns to the value taken
        ' before posting.
        again.Submit("__EVENTTARGET", "CSSToolbar$lbtnVoid")
        Assert.DoesNotContain("checked=""checked""", Regex.Match(again.Html, "<input id=""chkPosting""[^>]*>").Value)
        Assert.Equal(before, WebPage.Stock("PCT0000701", "G01"))
    End Sub

    Private Shared Sub UnknownItemIsRefused(ByVal folderAndPage As String, ByVal noBukti As String, ByVal noReg As String)
        Dim page As WebPage = OpenSale(folderAndPage, noBukti, noReg)
        ' The refusal of this code is recognised only by this exact message text on the returned
        ' page.
        AddLine(page, "RJ7XX99", "5")
        Assert.Contains("Maaf, Kuantitas barang anda kurang atau sama dengan nol", page.Html)
    End Sub

    Private Shared Sub LabelReachesTheSpoolFile(ByVal folderAndPage As String, ByVal noBukti As String, ByVal noReg As String, ByVal patient As String)
        Dim page As WebPage = OpenSale(folderAndPage, noBukti, noReg)
        AddLine(page, "PCT0000701", "10")
        Dim noResep As String = Value(page, "txtNoResep")
        page.Submit("btnDone", "Selesai")
        ' Chooses the ETIKET-FARMASI label through its radio button and clicks the print image
        ' button; the label text lands in a spool file of the same name under the source folder's
        ' App_Data.
        page.Submit("rdbEtiket", "ETIKET-FARMASI", "btnRightPanelPrintEtiket.x", "1", "btnRightPanelPrintEtiket.y", "1")
        Dim spool As String = IO.Path.Combine(SrcFolder(), "App_Data", "spool", "ETIKET-FARMASI")
        ' The whole spool file is read. It can hold earlier jobs, so the checks below look only at
        ' the text from the last occurrence of this prescription number.
        Dim text As String = IO.File.ReadAllText(spool)
        ' In the ZPL text the number appears as field data between ^FD and ^FS.
        Assert.Contains("^FD" & noResep & "^FS", text)
        Assert.Contains("^FDPro: " & patient, text.Substring(text.LastIndexOf(noResep)))
        ' Each field origin ^FO x,y after that occurrence must keep y plus 22 within the label
        ' length of the last ^LL in the file, which RightToLeft finds. With ^LL400, a y of 350
        ' gives 372 and passes, while a y of 390 gives 412 and fails.
        For Each field As Match In Regex.Matches(text.Substring(text.LastIndexOf(noResep)), "\^FO\d+,(\d+)")
            Assert.InRange(CInt(field.Groups(1).Value) + 22, 0, CInt(Regex.Match(text, "\^LL(\d+)", RegexOptions.RightToLeft).Groups(1).Value))
        Next
        ' The "Etiket Obat" labels begin with the hospital's name.
        Dim luar As String = IO.Path.Combine(IO.Path.GetDirectoryName(spool), "ETIKET-LUAR")
        ' The current length of ETIKET-LUAR, or 0 when the file does not exist yet, marks where
        ' this test's output begins, so earlier prints are skipped.
        Dim printed As Long = If(IO.File.Exists(luar), New IO.FileInfo(luar).Length, 0)
        page.Submit("btnObatDalamLuar", "Etiket Obat")
        ' The appended output must start with the printer reset ESC @ and control character 15,
        ' followed by the name line.
        Assert.StartsWith(Chr(27) & "@" & Chr(15) & "RS DRAVANIX" & vbCrLf, IO.File.ReadAllText(luar).Substring(CInt(printed)))
    End Sub

    ''' <summary>A quantity typed in the add-row panel works out the line's result and total; another location
    ''' shows the item's stock there (warehouse G15 of the report data: VIT0000152 holds 80 at L15B).</summary>
    Private Shared Sub QuantityAndLocationFillTheAddRow(ByVal folderAndPage As String, ByVal noBukti As String, ByVal noReg As String)
        Dim page As WebPage = OpenSale(folderAndPage, noBukti, noReg)
        page.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "PCT0000701")
        ' Posting the quantity as the event target makes the page work out the line. With 10 units
        ' the result reads 10.00 and the total 10,000.00, with a thousands comma and two decimals.
        page.Submit("__EVENTTARGET", "AddNewRow_txtJumlahObat", "AddNewRow_txtJumlahObat", "10")
        Assert.Equal("10.00", Value(page, "AddNewRow_Hasil"))
        Assert.Equal("10,000.00", Value(page, "AddNewRow_txtTotal"))
        ' Warehouse first, then item, then location; the stock shown is that of the item at the
        ' chosen location, 80.00 for VIT0000152 at L15B.
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G15")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "VIT0000152")
        page.Submit("__EVENTTARGET", "ddlLokasi", "ddlLokasi", "L15B")
        Assert.Contains("id=""AddNewRow_QtyStock"">80.00<", page.Html)
    End Sub

    ''' <summary>The outpatient billing headers of a registration (what posting writes and unposting deletes).</summary>
    Private Shared Function BillingHeaders(ByVal noReg As String) As Integer
        ' Counts the rows the stored procedure returns for the registration and the configured
        ' pharmacy medical-unit code; after a sale is posted and then unposted, the count must be
        ' zero.
        Return BusinessRulesTests.Rows("spfm_History_SelectForTransDtNull_pm", New SqlParameter("@md_noreg", noReg), New SqlParameter("@md_kdpmedis", HisConfiguration.SetVar_kdpmedisFarmasi)).Rows.Count
    End Function

    Private Shared Function SrcFolder() As String
        ' Walks up from the test's base directory until a folder holds src/DRAVANIX.vbproj. If
        ' none does, Parent eventually returns Nothing and reading FullName throws a
        ' NullReferenceException.
        Dim dir As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.File.Exists(IO.Path.Combine(dir.FullName, "src", "DRAVANIX.vbproj"))
            dir = dir.Parent
        Loop
        Return IO.Path.Combine(dir.FullName, "src")
    End Function

    <Fact>
    Public Sub RjPickerFromTheMenuOpensTheSaleOfTheRegistration()
        Dim page As WebPage = WebPage.LogIn()
        Assert.Contains("href=""" & RJ & "ResepRj_SelReg.aspx""", page.Html)
        page.Open(RJ & "ResepRj_SelReg.aspx")
        ' Finds the picker row whose openResepRJ call ends with registration RJ7-0001. Quotes
        ' appear HTML-encoded as &#39;, and each lazy group stays within its own quoted argument.
        Dim row As Match = Regex.Match(page.Html, "openResepRJ\(&#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(RJ7-0001)&#39;\)")
        Assert.True(row.Success)
        ' The five captured arguments are passed in the order nb, nt, no, kl, nr, as the row's
        ' script would pass them.
        page.Open(RJ & "reseprj.aspx?nb=" & row.Groups(1).Value & "&nt=" & row.Groups(2).Value & "&no=" & row.Groups(3).Value & "&kl=" & row.Groups(4).Value & "&nr=" & row.Groups(5).Value)
        Assert.Contains("07-00-01", page.Html)
        Assert.Equal("D01", Value(page, "txtKodeDokter"))
    End Sub

    <Fact>
    Public Sub RjPrescriptionIsSoldPostedAndReadBack()
        SellPostAndReadBack(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001", "19,000.00")
        ' Only the RJ variant checks that unposting leaves no billing header for the registration.
        Assert.Equal(0, BillingHeaders("RJ7-0001"))
    End Sub

    <Fact>
    Public Sub RjQuantityAndLocationFillTheAddRow()
        QuantityAndLocationFillTheAddRow(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
    End Sub

    <Fact>
    Public Sub RjUnknownItemCodeIsRefused()
        UnknownItemIsRefused(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
    End Sub

    <Fact>
    Public Sub RjLabelPrintWritesItsSpoolFile()
        LabelReachesTheSpoolFile(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001", "Ani")
    End Sub

    <Fact>
    Public Sub RjReportsOpenAtTheReportHost()
        Dim page As WebPage = OpenSale(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
        AddLine(page, "PCT0000701", "10")
        Dim noResep As String = Value(page, "txtNoResep")
        page.Submit("btnDone", "Selesai")
        ' Each print action leaves a report address in the returned page; %27 is the URL-encoded
        ' apostrophe around the prescription number.
        page.Submit("PrintCetakNotaResep", "Cetak Nota")
        Assert.Contains("/prohms/rj_print/FM/CetakNotaResepRJ.aspx?noresep=" & noResep, page.Html)
        ' The copy of the prescription uses report 89032, and the prescription itself uses report
        ' 89030 under medicalrecord.
        page.Submit("rdbCetakan", "ctkSalinanResep", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("PrintPreview.aspx?rpt=89032&par=%27" & noResep & "%27", page.Html)
        page.Submit("rdbCetakan", "ctkResep", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("/medicalrecord/PrintPreview.aspx?rpt=89030&par=%27" & noResep & "%27", page.Html)
        ' The doctor's prescription button opens the same report, 89030, but under pharmacy.
        page.Submit("btnCetakResepDokter", "Resep Dokter")
        Assert.Contains("/pharmacy/PrintPreview.aspx?rpt=89030&par=%27" & noResep & "%27", page.Html)
    End Sub

    <Fact>
    Public Sub RjLineWithoutItemCodeIsNotSaved()
        Dim page As WebPage = OpenSale(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
        ' The item-code postback is skipped, so the save runs without a code; the page lists the
        ' validation error and the grid stays empty.
        page.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        page.Submit("AddNewRow_txtJumlahObat", "5", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        Assert.Contains("<li>Kode Barang harus diisi", page.Html)
        Assert.Empty(ItemCodes(page))
    End Sub

    <Fact>
    Public Sub RjQuantityAboveTheStockIsRefused()
        Dim page As WebPage = OpenSale(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
        ' 600 units exceed the G01 stock. The expected message embeds the current stock as VB
        ' turns the Double into text, so the page must render the number the same way.
        AddLine(page, "PCT0000701", "600")
        Assert.Contains("Parasetamol 500 mg pada gudang dan lokasi ini hanya ada " & WebPage.Stock("PCT0000701", "G01") & ", tidak mencukupi untuk transaksi ini", page.Html)
    End Sub

    <Fact>
    Public Sub RjBlankPrescriptionCountCountsAsOne()
        BlankPrescriptionCountCountsAsOne(RJ & "reseprj.aspx", "RJ7-B0001", "RJ7-0001")
    End Sub

    ''' <summary>A blank R count works out the result as a count of one, and the line is saved.</summary>
    Private Shared Sub BlankPrescriptionCountCountsAsOne(ByVal path As String, ByVal noBukti As String, ByVal noReg As String)
        Dim page As WebPage = OpenSale(path, noBukti, noReg)
        page.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "PCT0000701")
        ' The R count is posted empty together with the quantity. A blank count is taken as one,
        ' so a quantity of 10 gives a result of 10.00.
        page.Submit("__EVENTTARGET", "AddNewRow_txtJumlahObat", "AddNewRow_txtJumlahObat", "10", "AddNewRow_txtJumlahR", "")
        Assert.Equal("10.00", Value(page, "AddNewRow_Hasil"))
        ' The count is left empty again on save, and the line must still be saved.
        page.Submit("AddNewRow_txtJumlahR", "", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        Assert.Equal({"PCT0000701"}, ItemCodes(page))
    End Sub

    <Fact>
    Public Sub RdPickerFromTheMenuOpensTheSaleOfTheRegistration()
        ' Same flow as the RJ picker, with the RD pages, openResepRD, registration RD7-0001,
        ' 07-00-02 and doctor D02.
        Dim page As WebPage = WebPage.LogIn()
        Assert.Contains("href=""" & RD & "ResepRdSelReg.aspx""", page.Html)
        page.Open(RD & "ResepRdSelReg.aspx")
        Dim row As Match = Regex.Match(page.Html, "openResepRD\(&#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(.*?)&#39;, &#39;(RD7-0001)&#39;\)")
        Assert.True(row.Success)
        page.Open(RD & "reseprd.aspx?nb=" & row.Groups(1).Value & "&nt=" & row.Groups(2).Value & "&no=" & row.Groups(3).Value & "&kl=" & row.Groups(4).Value & "&nr=" & row.Groups(5).Value)
        Assert.Contains("07-00-02", page.Html)
        Assert.Equal("D02", Value(page, "txtKodeDokter"))
    End Sub

    <Fact>
    Public Sub RdPrescriptionIsSoldPostedAndReadBack()
        ' Both areas expect the same total for the same two lines.
        SellPostAndReadBack(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001", "19,000.00")
    End Sub

    <Fact>
    Public Sub RdQuantityAndLocationFillTheAddRow()
        QuantityAndLocationFillTheAddRow(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001")
    End Sub

    <Fact>
    Public Sub RdBlankPrescriptionCountCountsAsOne()
        BlankPrescriptionCountCountsAsOne(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001")
    End Sub

    <Fact>
    Public Sub RdLineAtALocationWithoutRightsIsNotSaved()
        Dim page As WebPage = OpenSale(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001")
        page.Submit("__EVENTTARGET", "gridResep$ctl00$_lbtnAddNewRow")
        ' Uses the same warehouse, item and location as the add-row test, where the stock is
        ' shown. Here saving a line is refused with a message naming the warehouse and location,
        ' and the grid stays empty.
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G15")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "VIT0000152")
        page.Submit("__EVENTTARGET", "ddlLokasi", "ddlLokasi", "L15B")
        page.Submit("AddNewRow_txtJumlahObat", "2", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        Assert.Contains("Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang Gudang Laporan 15 dan Lokasi Rak Obat 15B", page.Html)
        Assert.Empty(ItemCodes(page))
    End Sub

    <Fact>
    Public Sub RdUnknownItemCodeIsRefused()
        UnknownItemIsRefused(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001")
    End Sub

    <Fact>
    Public Sub RdLabelPrintWritesItsSpoolFile()
        LabelReachesTheSpoolFile(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001", "Bayu")
    End Sub

    <Fact>
    Public Sub RdRegistrationNumberOpensTheSale()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(RD & "ResepRdSelReg.aspx")
        ' Typing the registration number and pressing Buka leads straight to reseprd.aspx for that
        ' registration, without a picker row.
        page.Submit("txtNoReg", "RD7-0001", "BtnNoReg", "Buka")
        Assert.Contains("reseprd.aspx", page.Url)
        Assert.Contains("07-00-02", page.Html)
    End Sub

    <Fact>
    Public Sub RdSaleShowsThePayerOfTheRegistration()
        Dim page As WebPage = OpenSale(RD & "reseprd.aspx", "RD7-B0001", "RD7-0001")
        ' The registration's payer code, 01, is shown in the sale page's label.
        Assert.Contains("id=""lblKdJaminBayar"">01<", page.Html)
    End Sub
End Class
