Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Over-the-counter sales, the cashier and sales to customers: resepBebas, byrBebas2 and
''' PenjualanC driven over HTTP on the running program, with the items, customer and seeded sales of
''' the stand-in's data (section "OTC sale, cashier, sales to customers").
''' </summary>
Public Class SalesOtcTests
    ''' <summary>
    ''' These are the three pages under test: the OTC sale, the cashier page that takes payment of a
    ''' sale given as ?i=number, and the sale to a customer.
    ''' </summary>
    Private Const Otc As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObat/resepBebas.aspx"
    Private Const Cashier As String = "/Web/byrBebas2.aspx"
    Private Const Customer As String = "/Web/secure/transaksi/Pelayanan/PenjualanBP/PenjualanBP/PenjualanC.aspx"

    ''' <summary>Opens the OTC sale and enters lines (item code, quantity) through its line panel.</summary>
    Private Shared Function OtcSale(ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Otc)
        ' Lines come as code/quantity pairs. ("I9OBAT1","2","I9OBAT2","1") runs i = 0 and 2. No
        ' arguments run no iteration and return the bare page, and an odd trailing code is
        ' skipped.
        For i As Integer = 0 To lines.Length - 2 Step 2
            ' Each line reopens the add-row panel, whose link id depends on the rows already in
            ' the grid, so it is matched in the current HTML every time.
            page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
            ' The code's change event fills the panel from the item before the quantity is posted
            ' together with the save button.
            page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", lines(i))
            page.Submit("AddNewRow_txtJumlahObat", lines(i + 1), "btnAddNewRow", "Simpan Item")
        Next
        Return page
    End Function

    ''' <summary>Enters an OTC sale of two lines (4,500.00), saves it and, when approve is set, posts it
    ''' (Approve); returns its number.</summary>
    Private Shared Function SavedSale(ByVal approve As Boolean) As String
        Dim page As WebPage = OtcSale("I9OBAT1", "2", "I9OBAT2", "1")
        ' btnDone closes line entry and the toolbar save then stores the sale. Approval, when
        ' asked for, posts it as a separate step after saving.
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnSave")
        If approve Then page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Return page.Field("txtNoResep")
    End Function

    ''' <summary>The posting box, checked (Mono writes the name before checked="checked").</summary>
    Private Const PostedBox As String = "name=""chkPosting""[^>]*checked=""checked"""

    <Fact>
    Public Sub OtcSaleOfTwoLinesIsSavedPostedAndReadBack()
        ' Stock at warehouse G01 is read before the sale, so the test checks the difference rather
        ' than absolute amounts.
        Dim before() As Double = {WebPage.Stock("I9OBAT1", "G01"), WebPage.Stock("I9OBAT2", "G01")}
        Dim noResep As String = SavedSale(True)
        Assert.NotEqual("", noResep)
        ' Posting must take 2 of the first item and 1 of the second out of G01.
        Assert.Equal({before(0) - 2, before(1) - 1}, {WebPage.Stock("I9OBAT1", "G01"), WebPage.Stock("I9OBAT2", "G01")})

        Dim again As WebPage = WebPage.LogIn()
        Assert.Contains("href=""/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObat/resepBebas.aspx""", again.Html)
        again.Open(Otc)
        ' Loading by number on a new session shows what was stored: the 4,500.00 total, both items
        ' and the checked posting box.
        again.Submit("__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        Assert.Equal("4,500.00", again.Field("lblTotal"))
        Assert.Contains("I9OBAT1", again.Html)
        Assert.Matches("_lblNamaItem[^>]*>PARASETAMOL 500 TAB<", again.Html)
        Assert.Contains("I9OBAT2", again.Html)
        Assert.Matches(PostedBox, again.Html)
    End Sub

    ''' <summary>Opens the OTC sale noResep on a page of its own (a browser window).</summary>
    Private Shared Function OpenSale(ByVal noResep As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Otc)
        page.Submit("__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        Return page
    End Function

    <Fact>
    Public Sub PostedOtcSaleIsUnposted()
        ' Stock is read before the sale is made. After unposting it must be back at this value,
        ' which means the posting's withdrawal was fully returned.
        Dim before As Double = WebPage.Stock("I9OBAT1", "G01")
        Dim noResep As String = SavedSale(True)
        Dim page As WebPage = OpenSale(noResep)
        ' The second page is opened while the sale is still posted, and it keeps that view after
        ' the first page unposts.
        Dim second As WebPage = OpenSale(noResep)
        Assert.Matches(PostedBox, page.Html)
        page.Submit("btnUnposting", "Batal Posting")
        Assert.DoesNotMatch(PostedBox, page.Html)
        Assert.Equal(before, WebPage.Stock("I9OBAT1", "G01"))
        Assert.Contains("Anda harus posting transaksi untuk membatalkan posting", page.Html)
        ' Batal Posting again in a second window, opened while the sale was posted, gives nothing back.
        second.Submit("btnUnposting", "Batal Posting")
        ' Unposting from the second page must not add the stock back a second time.
        Assert.Equal(before, WebPage.Stock("I9OBAT1", "G01"))
    End Sub

    <Fact>
    Public Sub OtcSaleWithAPostedReturnIsNotUnposted()
        Dim noResep As String = SavedSale(True)
        ' A posted over-the-counter return of one of each line is made against the sale before
        ' unposting is tried.
        ReturnsTests.PostOverTheCounterReturn(noResep)
        Dim before As Double = WebPage.Stock("I9OBAT1", "G01")
        Dim page As WebPage = OpenSale(noResep)
        page.Submit("btnUnposting", "Batal Posting")
        ' The sale stays posted and stock does not move, so unposting is refused while a posted
        ' return exists.
        Assert.Matches(PostedBox, page.Html)
        Assert.Equal(before, WebPage.Stock("I9OBAT1", "G01"))
    End Sub

    <Fact>
    Public Sub ApprovedOtcSalePrintsItsLabelsToTheSpoolFile()
        Dim page As WebPage = OtcSale("I9OBAT1", "1")
        page.Submit("btnDone", "Selesai")
        ' Here approval follows line entry without a separate save.
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = page.Field("txtNoResep")
        ' An image button is submitted as its .x/.y click coordinates.
        page.Submit("btnRightPanelPrintEtiket.x", "1", "btnRightPanelPrintEtiket.y", "1")
        Assert.Equal(HttpStatusCode.OK, page.Status)
        ' The spool file is reached four folders up from the test output directory, in the
        ' program's App_Data folder; the path only works with that layout.
        Dim spool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "spool", "LABEL9")
        Dim text As String = File.ReadAllText(spool)
        ' The sale number is expected as a field at origin 430,41 of the printed label.
        Assert.Contains("^FO430,41^FD" & noResep & "^FS", text)
        ' Searching from the last occurrence of the number limits the check to the label just
        ' printed, since the file holds earlier labels too.
        Assert.Contains("^FDPARASETAMOL 500 TAB^FS", text.Substring(text.LastIndexOf(noResep)))
    End Sub

    ''' <summary>Each field of a label, a line of the 22-dot detail font from its origin, ends within the
    ''' label's length of 210 dots (^LL210): the dosage lines are printed, not cut off.</summary>
    <Fact>
    Public Sub PrintedLabelKeepsItsFieldsWithinTheLabelLength()
        Dim page As WebPage = OtcSale("I9OBAT1", "1")
        page.Submit("btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = page.Field("txtNoResep")
        page.Submit("btnRightPanelPrintEtiket.x", "1", "btnRightPanelPrintEtiket.y", "1")
        Dim text As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "spool", "LABEL9"))
        ' Every field origin of the latest label is checked. For ^FO430,41 the field ends at 41 +
        ' 22 = 63, which is within 0 to 210.
        For Each field As Match In Regex.Matches(text.Substring(text.LastIndexOf(noResep)), "\^FO\d+,(\d+)")
            Assert.InRange(CInt(field.Groups(1).Value) + 22, 0, 210)
        Next
    End Sub

    <Fact>
    Public Sub LineWithAnUnknownItemIsRefused()
        Dim page As WebPage = OtcSale("I9NOSUCH", "1")
        Assert.Contains("Maaf, Kuantitas barang anda kurang atau sama dengan nol", page.Html)
    End Sub

    ''' <summary>A quantity typed in the line panel works out the line's result and total; another location
    ''' shows the item's stock there (warehouse G15 of the report data: VIT0000152 holds 80 at L15B).</summary>
    <Fact>
    Public Sub QuantityAndLocationFillTheLinePanel()
        ' This reuses the inpatient check on the OTC page opened with no lines, passing this
        ' page's item instead of the default.
        SalesRiTests.QuantityAndLocationFillTheAddRow(OtcSale(), "I9OBAT1")
    End Sub

    <Fact>
    Public Sub CashierRefusesToTakePaymentOfASaleThatIsNotPosted()
        Dim page As WebPage = WebPage.LogIn()
        ' The sale is saved but not approved, so the cashier must refuse the payment.
        page.Open(Cashier & "?i=" & SavedSale(False))
        page.Submit("txtTotalPembayaranCash", "10000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Maaf anda belum melakukan posting di transaksi resep", page.Html)
    End Sub

    <Fact>
    Public Sub CashierTakesACashPaymentOfAPostedSaleAndVoidsIt()
        Dim noResep As String = SavedSale(True)
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Cashier & "?i=" & noResep)
        ' The amount due equals the sale's 4,500.00 total.
        Assert.Equal("4,500.00", page.Field("txtPembayaranPasien_Akhir"))
        ' 5,000 cash covers the 4,500.00 due; a non-empty payment number shows the payment was
        ' saved.
        page.Submit("txtTotalPembayaranCash", "5000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noBayar As String = page.Field("txtNobayar")
        Assert.NotEqual("", noBayar)
        Dim paid As WebPage = WebPage.LogIn()
        paid.Open(Cashier)
        ' Reading the payment back on a fresh page must show nothing left to pay.
        paid.Submit("__EVENTTARGET", "txtNobayar", "txtNobayar", noBayar)
        Assert.Equal("0.00", paid.Field("txtSisaPasien"))
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnVoid")
        Assert.Contains("PEMBAYARAN INI SUDAH DIBATALKAN", page.Html)
        ' The voided payment no longer counts: the sale is paid again.
        page.Open(Cashier & "?i=" & noResep)
        ' After the void, a second payment of the same sale is accepted.
        page.Submit("txtTotalPembayaranCash", "5000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.NotEqual("", page.Field("txtNobayar"))
    End Sub

    <Fact>
    Public Sub CashierRefusesAPaymentBelowTheAmountDue()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Cashier & "?i=" & SavedSale(True))
        ' 1,000 is below the 4,500.00 due, and the save must be refused with this message.
        page.Submit("txtTotalPembayaranCash", "1000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Proses Piutang Pribadi dibatalkan, Pasien tidak memiliki no. rekam medis", page.Html)
    End Sub

    ''' <summary>Card, fee and discount boxes the cashier cleared count as 0: the cash payment is saved.</summary>
    <Fact>
    Public Sub CashierTakesACashPaymentWithClearedCardAndDiscountBoxes()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Cashier & "?i=" & SavedSale(True))
        ' The card, fee and discount boxes are posted as empty strings.
        page.Submit("txtTotalPembayaranCash", "5000", "txtTotalBayarKartu1", "", "txtFeeKartu1", "", "txtDiskon", "", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Equal(HttpStatusCode.OK, page.Status)
        Assert.NotEqual("", page.Field("txtNobayar"))
    End Sub

    ''' <summary>Saving a payment opened by its number again keeps that number and stores the change.</summary>
    <Fact>
    Public Sub CashierSavesTheEditOfAnOpenedPayment()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Cashier & "?i=" & SavedSale(True))
        page.Submit("txtTotalPembayaranCash", "5000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noBayar As String = page.Field("txtNobayar")
        Dim edit As WebPage = WebPage.LogIn()
        edit.Open(Cashier)
        ' The payment is loaded by number in a second session and changed only in the payer field.
        edit.Submit("__EVENTTARGET", "txtNobayar", "txtNobayar", noBayar)
        edit.Submit("txtPembayar", "BUDI SANTOSO", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        ' Saving must keep the payment number instead of making a new payment.
        Assert.Equal(noBayar, edit.Field("txtNobayar"))
        Dim again As WebPage = WebPage.LogIn()
        again.Open(Cashier)
        again.Submit("__EVENTTARGET", "txtNobayar", "txtNobayar", noBayar)
        Assert.Equal("BUDI SANTOSO", again.Field("txtPembayar"))
    End Sub

    <Fact>
    Public Sub CashierPrintsTheReceiptOfAPayment()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Cashier)
        ' KW9SEED2 is a payment already in the data, loaded by number before printing.
        page.Submit("__EVENTTARGET", "txtNobayar", "txtNobayar", "KW9SEED2")
        page.Submit("rdbCetakan", "CetakKuitansi", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        ' The receipt opens as a report preview whose par is the quoted payment number in URL
        ' encoding, where %27 is the apostrophe.
        Assert.Contains("PrintPreview.aspx?rpt=89038&par=%27KW9SEED2%27", page.Html)
        page.Submit("rdbCetakan", "CetakKuitansi-En", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        ' The English choice adds a second quoted parameter, Eng, after an encoded comma (%2c).
        Assert.Contains("PrintPreview.aspx?rpt=89038&par=%27KW9SEED2%27%2c%27Eng%27", page.Html)
    End Sub

    <Fact>
    Public Sub SaleToACustomerIsSavedPostedAndReadBack()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Customer)
        ' The customer code's change event loads the customer, whose name must then appear.
        page.Submit("__EVENTTARGET", "txtKodeCustomer", "txtKodeCustomer", "C9CAB1")
        Assert.Contains("APOTEK CABANG SATU", page.Html)
        For Each line As String() In {New String() {"I9OBAT1", "3"}, New String() {"I9OBAT2", "2"}}
            ' As on the OTC page, the add-row link id is found fresh for each line; this page
            ' prefixes its panel fields with PenjC_.
            page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenjC\$ctl\d+\$__lbtnAddNewRow").Value)
            page.Submit("__EVENTTARGET", "PenjC_AddNewRow_txtKodeItem", "PenjC_AddNewRow_txtKodeItem", line(0))
            page.Submit("PenjC_AddNewRow_txtKuantitas", line(1), "PenjC_btnAddNewRow", "Simpan Item")
        Next
        page.Submit("PenjC_btnDone", "Selesai")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noBukti As String = page.Field("txtNoBukti")
        ' Sales to customers are expected to get numbers starting with SC.
        Assert.StartsWith("SC", noBukti)

        page.Open(Customer)
        page.Submit("__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        ' Read back on the reopened page, the two lines must total 7,040.00.
        Assert.Equal("7,040.00", page.Field("lblTotal"))
        Assert.Contains("I9OBAT2", page.Html)
        Assert.Matches("_lblNamaItem[^>]*>AMOXICILLIN 500 KAP<", page.Html)
        Assert.Matches(PostedBox, page.Html)
    End Sub

    <Fact>
    Public Sub SaleToACustomerWithPPnAddsThePPnToTheTotal()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Customer)
        page.Submit("__EVENTTARGET", "txtKodeCustomer", "txtKodeCustomer", "C9CAB1")
        ' PPn is switched on before any line is added, so the line is taxed as it is saved.
        page.Submit("__EVENTTARGET", "chkPPn", "chkPPn", "on")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenjC\$ctl\d+\$__lbtnAddNewRow").Value)
        page.Submit("__EVENTTARGET", "PenjC_AddNewRow_txtKodeItem", "PenjC_AddNewRow_txtKodeItem", "I9OBAT1")
        page.Submit("PenjC_AddNewRow_txtKuantitas", "3", "PenjC_btnAddNewRow", "Simpan Item")
        ' 264.00 is a tenth of the 2,640.00 line (2,904.00 − 264.00), so the total after PPn is
        ' 2,640.00 + 264.00 = 2,904.00.
        Assert.Equal("264.00", page.Field("lblPPn"))
        Assert.Equal("2,904.00", page.Field("lblTotalAftPPn"))
    End Sub
End Class
