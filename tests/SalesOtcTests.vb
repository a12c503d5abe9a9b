Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Over-the-counter sales, the cashier and sales to customers (issue 9): resepBebas, byrBebas2 and
''' PenjualanC driven over HTTP on the running program, with the items, customer and seeded sales of
''' the stand-in's data (section "issue 9").
''' </summary>
Public Class SalesOtcTests
    Private Const Otc As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObat/resepBebas.aspx"
    Private Const Cashier As String = "/Web/byrBebas2.aspx"
    Private Const Customer As String = "/Web/secure/transaksi/Pelayanan/PenjualanBP/PenjualanBP/PenjualanC.aspx"

    Private Shared Function LogIn() As WebPage
        Dim page As New WebPage()
        page.Open("/Web/Login.aspx")
        page.PostBack("txtUserID", "admin", "btnLogin", "Login")
        Return page
    End Function

    ''' <summary>Posts the form back as a browser does: every enabled field as shown, then the given ones.</summary>
    Private Shared Sub Post(ByVal page As WebPage, ByVal ParamArray nameValues() As String)
        Dim given As New HashSet(Of String)
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            given.Add(nameValues(i))
        Next
        Dim fields As New List(Of String)
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*>")
            Dim name As String = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            Dim type As String = Regex.Match(m.Value, "type=""([^""]*)""").Groups(1).Value
            If name = "" OrElse name.StartsWith("__") OrElse given.Contains(name) OrElse m.Value.Contains("disabled") Then Continue For
            Dim value As String = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            If type = "text" OrElse ((type = "checkbox" OrElse type = "radio") AndAlso m.Value.Contains("checked")) Then
                fields.Add(name)
                fields.Add(If(type = "checkbox", "on", value))
            End If
        Next
        For Each m As Match In Regex.Matches(page.Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim name As String = Regex.Match(m.Groups(1).Value, "name=""([^""]*)""").Groups(1).Value
            Dim opt As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If name = "" OrElse given.Contains(name) OrElse m.Groups(1).Value.Contains("disabled") OrElse Not opt.Success Then Continue For
            fields.Add(name)
            fields.Add(WebUtility.HtmlDecode(opt.Groups(1).Value))
        Next
        fields.AddRange(nameValues)
        page.PostBack(fields.ToArray())
    End Sub

    Private Shared Function Field(ByVal page As WebPage, ByVal name As String) As String
        Dim tag As String = Regex.Match(page.Html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>Opens the OTC sale and enters lines (item code, quantity) through its line panel.</summary>
    Private Shared Function OtcSale(ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = LogIn()
        page.Open(Otc)
        For i As Integer = 0 To lines.Length - 2 Step 2
            Post(page, "__EVENTTARGET", Regex.Match(page.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
            Post(page, "__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", lines(i))
            Post(page, "AddNewRow_txtJumlahObat", lines(i + 1), "btnAddNewRow", "Simpan Item")
        Next
        Return page
    End Function

    ''' <summary>Enters an OTC sale of two lines (4,500.00), saves it and, when approve is set, posts it
    ''' (Approve); returns its number.</summary>
    Private Shared Function SavedSale(ByVal approve As Boolean) As String
        Dim page As WebPage = OtcSale("I9OBAT1", "2", "I9OBAT2", "1")
        Post(page, "btnDone", "Selesai")
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnSave")
        If approve Then Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Return Field(page, "txtNoResep")
    End Function

    ''' <summary>The posting box, checked (Mono writes the name before checked="checked").</summary>
    Private Const PostedBox As String = "name=""chkPosting""[^>]*checked=""checked"""

    <Fact>
    Public Sub OtcSaleOfTwoLinesIsSavedPostedAndReadBack()
        Dim noResep As String = SavedSale(True)
        Assert.NotEqual("", noResep)

        Dim again As WebPage = LogIn()
        Assert.Contains("href=""/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObat/resepBebas.aspx""", again.Html)
        again.Open(Otc)
        Post(again, "__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        Assert.Equal("4,500.00", Field(again, "lblTotal"))
        Assert.Contains("I9OBAT1", again.Html)
        Assert.Contains("I9OBAT2", again.Html)
        Assert.Matches(PostedBox, again.Html)
    End Sub

    <Fact>
    Public Sub PostedOtcSaleIsUnposted()
        Dim page As WebPage = LogIn()
        page.Open(Otc)
        Post(page, "__EVENTTARGET", "txtNoResep", "txtNoResep", SavedSale(True))
        Assert.Matches(PostedBox, page.Html)
        Post(page, "btnUnposting", "Batal Posting")
        Assert.DoesNotMatch(PostedBox, page.Html)
        Assert.Contains("Anda harus posting transaksi untuk membatalkan posting", page.Html)
    End Sub

    <Fact>
    Public Sub ApprovedOtcSalePrintsItsLabelsToTheSpoolFile()
        Dim page As WebPage = OtcSale("I9OBAT1", "1")
        Post(page, "btnDone", "Selesai")
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = Field(page, "txtNoResep")
        Post(page, "btnRightPanelPrintEtiket.x", "1", "btnRightPanelPrintEtiket.y", "1")
        Assert.Equal(HttpStatusCode.OK, page.Status)
        Dim spool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "spool", "LABEL9")
        Assert.Contains("^FO430,41^FD" & noResep & "^FS", File.ReadAllText(spool))
    End Sub

    <Fact>
    Public Sub LineWithAnUnknownItemIsRefused()
        Dim page As WebPage = OtcSale("I9NOSUCH", "1")
        Assert.Contains("Maaf, Kuantitas barang anda kurang atau sama dengan nol", page.Html)
    End Sub

    <Fact>
    Public Sub CashierRefusesToTakePaymentOfASaleThatIsNotPosted()
        Dim page As WebPage = LogIn()
        page.Open(Cashier & "?i=" & SavedSale(False))
        Post(page, "txtTotalPembayaranCash", "10000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Maaf anda belum melakukan posting di transaksi resep", page.Html)
    End Sub

    <Fact>
    Public Sub CashierTakesACashPaymentOfAPostedSaleAndVoidsIt()
        Dim page As WebPage = LogIn()
        page.Open(Cashier & "?i=" & SavedSale(True))
        Assert.Equal("4,500.00", Field(page, "txtPembayaranPasien_Akhir"))
        Post(page, "txtTotalPembayaranCash", "5000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.NotEqual("", Field(page, "txtNobayar"))
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnVoid")
        Assert.Contains("PEMBAYARAN INI SUDAH DIBATALKAN", page.Html)
    End Sub

    <Fact>
    Public Sub CashierRefusesAPaymentBelowTheAmountDue()
        Dim page As WebPage = LogIn()
        page.Open(Cashier & "?i=" & SavedSale(True))
        Post(page, "txtTotalPembayaranCash", "1000", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains("Proses Piutang Pribadi dibatalkan, Pasien tidak memiliki no. rekam medis", page.Html)
    End Sub

    <Fact>
    Public Sub CashierPrintsTheReceiptOfAPayment()
        Dim page As WebPage = LogIn()
        page.Open(Cashier)
        Post(page, "__EVENTTARGET", "txtNobayar", "txtNobayar", "KW9SEED2")
        Post(page, "rdbCetakan", "CetakKuitansi", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("PrintPreview.aspx?rpt=89038&par=%27KW9SEED2%27", page.Html)
    End Sub

    <Fact>
    Public Sub SaleToACustomerIsSavedPostedAndReadBack()
        Dim page As WebPage = LogIn()
        page.Open(Customer)
        Post(page, "__EVENTTARGET", "txtKodeCustomer", "txtKodeCustomer", "C9CAB1")
        Assert.Contains("APOTEK CABANG SATU", page.Html)
        For Each line As String() In {New String() {"I9OBAT1", "3"}, New String() {"I9OBAT2", "2"}}
            Post(page, "__EVENTTARGET", Regex.Match(page.Html, "gridPenjC\$ctl\d+\$__lbtnAddNewRow").Value)
            Post(page, "__EVENTTARGET", "PenjC_AddNewRow_txtKodeItem", "PenjC_AddNewRow_txtKodeItem", line(0))
            Post(page, "PenjC_AddNewRow_txtKuantitas", line(1), "PenjC_btnAddNewRow", "Simpan Item")
        Next
        Post(page, "PenjC_btnDone", "Selesai")
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noBukti As String = Field(page, "txtNoBukti")
        Assert.StartsWith("SC", noBukti)

        page.Open(Customer)
        Post(page, "__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        Assert.Equal("7,040.00", Field(page, "lblTotal"))
        Assert.Contains("I9OBAT2", page.Html)
        Assert.Matches(PostedBox, page.Html)
    End Sub
End Class
