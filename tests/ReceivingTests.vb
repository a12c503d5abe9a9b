Imports System.Net
Imports System.Text.RegularExpressions
Imports DRAVANIX.BussinessRules
Imports Xunit

''' <summary>
''' Receiving (issue 12): goods received against an order (penerimaanBarang), the supplier's invoice
''' number of a receipt corrected (Web/UpdateNoFaktur.aspx) and consignment goods returned
''' (pengembalianBrgKonsi), driven over HTTP on the running program with the items and suppliers of the
''' stand-in's data (section "issue 12"). Each order is one of the test's own, of a supplier of its own.
''' </summary>
Public Class ReceivingTests
    Private Const Receipt As String = "/Web/secure/transaksi/Farmasi/Pembelian/PenerimaanBarang/penerimaanBarang.aspx"
    Private Const Konsinyasi As String = "/Web/secure/transaksi/Farmasi/BarangKonsinyasi/PengembalianKonsinyasi/pengembalianBrgKonsi.aspx"

    Private Shared Function LogIn() As WebPage
        Dim page As New WebPage()
        page.Open("/Web/Login.aspx")
        page.PostBack("txtUserID", "admin", "btnLogin", "Login")
        Return page
    End Function

    ''' <summary>Posts the form back as a browser does: every enabled field as shown, then the given ones.</summary>
    Private Shared Sub Post(ByVal page As WebPage, ByVal ParamArray nameValues() As String)
        Dim fields As New List(Of String)
        For Each m As Match In Regex.Matches(page.Html, "<input[^>]*>")
            Dim name As String = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            Dim type As String = Regex.Match(m.Value, "type=""([^""]*)""").Groups(1).Value
            If name = "" OrElse name.StartsWith("__") OrElse Array.IndexOf(nameValues, name) >= 0 OrElse m.Value.Contains("disabled") Then Continue For
            If type = "text" OrElse (type = "checkbox" AndAlso m.Value.Contains("checked")) Then
                fields.Add(name)
                fields.Add(If(type = "checkbox", "on", WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)))
            End If
        Next
        For Each m As Match In Regex.Matches(page.Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim name As String = Regex.Match(m.Groups(1).Value, "name=""([^""]*)""").Groups(1).Value
            Dim opt As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If name = "" OrElse Array.IndexOf(nameValues, name) >= 0 OrElse m.Groups(1).Value.Contains("disabled") OrElse Not opt.Success Then Continue For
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

    ''' <summary>A posted order of a supplier of its own whose lines (item, unit, factor, quantity; price
    ''' 1,000) are approved, as the purchase-order pages store it. Returns the supplier's code.</summary>
    Private Shared Function NewOrder(ByVal ParamArray lines() As String) As String
        Dim code As String = Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
        Dim noPesan As String = (New pesananHD)(Date.Today).Value
        Using hd As New pesananHD()
            hd.Nopesan = noPesan : hd.Kdsupplier = "S" & code : hd.Tglpesan = Date.Today
            hd.Kdpesan = "P01" : hd.mataUang = "IDR" : hd.kurs = 1D : hd.Posting = True
            Assert.True(hd.Insert())
        End Using
        For i As Integer = 0 To lines.Length - 1 Step 4
            Using dt As New pesananDT()
                dt.Nopesan = noPesan : dt.Kdbarang = lines(i) : dt.Satuan = lines(i + 1) : dt.Faktor = CDbl(lines(i + 2))
                dt.Qtypesan = CDbl(lines(i + 3)) : dt.Harga = 1000D : dt.Diskonpc = 0 : dt.Diskonpc2 = 0 : dt.Bonus = False : dt.IsApprove = True
                Assert.True(dt.Insert())
            End Using
        Next
        Return "S" & code
    End Function

    ''' <summary>A new receipt of the supplier's order lines through Salin Pesanan: per line the quantity,
    ''' batch and expiry date typed into the copy grid.</summary>
    Private Shared Function ReceiveOrder(ByVal supplier As String, ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = LogIn()
        page.Open(Receipt)
        Post(page, "__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", supplier)
        Post(page, "txtNoKirim", "FK-" & supplier, "btnSalinPesanan", "Salin Pesanan")
        Dim fields As New List(Of String) From {"btnSavePesanan", "Simpan"}
        For i As Integer = 0 To lines.Length - 1 Step 3
            Dim row As String = "gridSalinPesanan$ctl0" & (i \ 3 + 1) & "$"
            fields.AddRange({row & "_chkPesan", "on", row & "txtQtySisa", lines(i), row & "_txtNoBatch", lines(i + 1), row & "_txtExpired", lines(i + 2)})
        Next
        Post(page, fields.ToArray())
        Return page
    End Function

    <Fact>
    Public Sub ReceiptOfTwoOrderLinesIsSavedPostedAndReadBack()
        Dim supplier As String = NewOrder("I12OB01", "VIAL", "1", "10", "I12OB02", "BOX", "100", "5")
        Dim page As WebPage = ReceiveOrder(supplier, "10", "B-OB1", "31-12-2027", "5", "B-OB2", "30-06-2027")
        Dim noTerima As String = Field(page, "txtNoPenerimaan")
        Assert.Matches("^TR\d{8}$", noTerima)
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")

        Dim again As WebPage = LogIn()
        Assert.Contains("href=""" & Receipt & """", again.Html)
        again.Open(Receipt & "?ID=" & noTerima)
        Assert.Contains("Penerimaan ini sudah di-approve.", again.Html)
        Assert.Equal("FK-" & supplier, Field(again, "txtNoKirim"))
        Assert.Matches("Seftriakson 1 g.*B-OB1.*31-12-2027.*Ranitidin 150 mg.*B-OB2.*30-06-2027", Regex.Replace(again.Html, "\s+", " "))
        Assert.Equal("15,000.00", Field(again, "lblTotal"))
    End Sub

    <Fact>
    Public Sub InvoiceNumberOfAPostedReceiptIsCorrected()
        Dim supplier As String = NewOrder("I12OB02", "BOX", "100", "2")
        Dim page As WebPage = ReceiveOrder(supplier, "2", "B-OB3", "")
        Dim noTerima As String = Field(page, "txtNoPenerimaan")
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")
        page.Open(Receipt & "?ID=" & noTerima)
        Assert.Contains("NewWindow('/Web/UpdateNoFaktur.aspx?bpb='", WebUtility.HtmlDecode(page.Html))

        page.Open("/Web/UpdateNoFaktur.aspx?bpb=" & noTerima & "&kds=" & supplier & "&nms=&nof=FK-" & supplier)
        Post(page, "txtNoFaktur", "FK-BARU", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        page.Open(Receipt & "?ID=" & noTerima)
        Assert.Equal("FK-BARU", Field(page, "txtNoKirim"))
    End Sub

    <Fact>
    Public Sub ConsignmentReturnOfTwoItemsIsSavedAndReadBack()
        Dim page As WebPage = LogIn()
        Assert.Contains("href=""" & Konsinyasi & """", page.Html)
        page.Open(Konsinyasi)
        Post(page, "__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S02")
        For Each line As String() In {New String() {"I12KS01", "3"}, New String() {"I12KS02", "2"}}
            Post(page, "__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
            Post(page, "__EVENTTARGET", "Penerimaan_AddNewRow_txtKodeItem", "Penerimaan_AddNewRow_txtKodeItem", line(0))
            Post(page, "Penerimaan_AddNewRow_txtKuantitas", line(1), "Penerimaan_btnAddNewRow", "Simpan Item")
        Next
        Post(page, "Penerimaan_btnDone", "Selesai")
        Post(page, "txtcatatan", "Retur konsinyasi", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noKembali As String = Field(page, "txtNoPengembalian")
        Assert.Matches("^KK\d{8}$", noKembali)

        Dim again As WebPage = LogIn()
        again.Open(Konsinyasi)
        Post(again, "__EVENTTARGET", "txtNoPengembalian", "txtNoPengembalian", noKembali)
        Assert.Equal("Retur konsinyasi", Field(again, "txtcatatan"))
        Assert.Matches("Benang Jahit Konsinyasi.*1,200,000.00.*Kasa Steril Konsinyasi.*300,000.00", Regex.Replace(again.Html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub ReceivingMoreThanOrderedIsRefusedWhenPosted()
        Dim supplier As String = NewOrder("I12OB02", "BOX", "100", "2")
        Dim page As WebPage = ReceiveOrder(supplier, "2", "B-OB4", "")
        Post(page, "__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnEdit").Value)
        Post(page, "Penerimaan_AddNewRow_txtKuantitas", "3", "Penerimaan_btnAddNewRow", "Simpan Item")
        Post(page, "__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.Equal(HttpStatusCode.InternalServerError, page.Status)
        Assert.Contains("Maaf, Ada item pada penerimaan ini Jumlahnya lebih besar dari pesanan dan belum di konfirmasi.", page.Html)
    End Sub

    <Fact>
    Public Sub UnknownOrderLineLeavesNoLineToSave()
        Dim page As WebPage = LogIn()
        page.Open(Receipt)
        Post(page, "__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S01")
        Post(page, "__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
        Post(page, "__EVENTTARGET", "Penerimaan_AddNewRow_txtCounter", "Penerimaan_AddNewRow_txtCounter", Guid.NewGuid().ToString())
        Assert.Equal("", Field(page, "Penerimaan_AddNewRow_txtKodeItem"))
        Post(page, "Penerimaan_btnAddNewRow", "Simpan Item")
        Assert.Contains("Kode item harus diisi", page.Html)
        Assert.Equal("", Field(page, "txtNoPenerimaan"))
    End Sub

    <Fact>
    Public Sub ItemThatNeedsAnExpiryDateIsNotReceivedWithoutOne()
        Dim supplier As String = NewOrder("I12OB01", "VIAL", "1", "4")
        Dim page As WebPage = ReceiveOrder(supplier, "4", "B-OB5", "")
        Assert.Contains("Maaf, Item dengan Kode I12OB01 harus diisi tgl expirednya karena telah ditentukan pada master item", page.Html)
    End Sub

    <Fact>
    Public Sub ConsignmentCopyWithNoLinePickedIsRefused()
        Dim page As WebPage = LogIn()
        page.Open(Konsinyasi)
        Post(page, "__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S02")
        Post(page, "btnSalinFaktur", "Salin Faktur")
        Assert.Contains("Kasa Steril Konsinyasi", page.Html)
        Post(page, "btnSaveFaktur", "Simpan")
        Assert.Contains("Anda belum memilih Barang konsinyasi yang akan dikembalikan !", page.Html)
    End Sub

    <Fact>
    Public Sub InvoiceNumberWithoutAReceiptIsNotSaved()
        Dim page As WebPage = LogIn()
        page.Open("/Web/UpdateNoFaktur.aspx")
        Post(page, "txtNoFaktur", "FK-TANPA", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains(">No. Penerimaan harus diisi</span>", page.Html)
    End Sub
End Class
