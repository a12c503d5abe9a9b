Imports System.Net
Imports System.Text.RegularExpressions
Imports DRAVANIX.BussinessRules
Imports Xunit

''' <summary>
''' Receiving: goods received against an order (penerimaanBarang), the supplier's invoice
''' number of a receipt corrected (Web/UpdateNoFaktur.aspx) and consignment goods returned
''' (pengembalianBrgKonsi), driven over HTTP on the running program with the items and suppliers of the
''' stand-in's data (section "receiving"). Each order is one of the test's own, of a supplier of its own.
''' </summary>
Public Class ReceivingTests
    Private Const Receipt As String = "/Web/secure/transaksi/Farmasi/Pembelian/PenerimaanBarang/penerimaanBarang.aspx"
    Private Const Konsinyasi As String = "/Web/secure/transaksi/Farmasi/BarangKonsinyasi/PengembalianKonsinyasi/pengembalianBrgKonsi.aspx"

    ''' <summary>A posted order of a supplier of its own whose lines (item, unit, factor, quantity; price
    ''' 1,000) are approved, as the purchase-order pages store it. Returns the supplier's code.</summary>
    Private Shared Function NewOrder(ByVal ParamArray lines() As String) As String
        ' Eight upper-cased hex characters of a new GUID, prefixed with "S" here and at the
        ' return, give each order a supplier of its own, so a receipt's Salin Pesanan grid lists
        ' only this call's lines.
        Dim code As String = Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
        ' The order number comes from the default member of a throwaway pesananHD given today's
        ' date, and it keys both the header and every line inserted below.
        Dim noPesan As String = (New pesananHD)(Date.Today).Value
        Using hd As New pesananHD()
            hd.Nopesan = noPesan : hd.Kdsupplier = "S" & code : hd.Tglpesan = Date.Today
            hd.Kdpesan = "P01" : hd.mataUang = "IDR" : hd.kurs = 1D : hd.Posting = True
            ' Posting is set to True so the order counts as posted. The Assert stops the test here
            ' if the header is not stored.
            Assert.True(hd.Insert())
        End Using
        ' Arguments come in groups of four (item, unit, factor, quantity). A count that is not a
        ' multiple of four reads past the array's end and throws IndexOutOfRangeException.
        For i As Integer = 0 To lines.Length - 1 Step 4
            Using dt As New pesananDT()
                dt.Nopesan = noPesan : dt.Kdbarang = lines(i) : dt.Satuan = lines(i + 1) : dt.Faktor = CDbl(lines(i + 2))
                ' Every line costs 1,000 per order unit with no discounts and no bonus, and it is
                ' approved. Receipt totals in the tests follow from this, e.g. 10 + 5 units give
                ' 15,000.00.
                dt.Qtypesan = CDbl(lines(i + 3)) : dt.Harga = 1000D : dt.Diskonpc = 0 : dt.Diskonpc2 = 0 : dt.Bonus = False : dt.IsApprove = True
                Assert.True(dt.Insert())
            End Using
        Next
        Return "S" & code
    End Function

    ''' <summary>A new receipt of the supplier's order lines through Salin Pesanan: per line the quantity,
    ''' batch and expiry date typed into the copy grid.</summary>
    Private Shared Function ReceiveOrder(ByVal supplier As String, ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Receipt)
        ' Posting the text box as its own __EVENTTARGET raises its change postback, which loads
        ' the supplier before the delivery number and copy button are sent.
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", supplier)
        ' The delivery number is "FK-" plus the supplier code, which later tests read back from
        ' txtNoKirim.
        page.Submit("txtNoKirim", "FK-" & supplier, "btnSalinPesanan", "Salin Pesanan")
        Dim fields As New List(Of String) From {"btnSavePesanan", "Simpan"}
        ' Arguments come in triples (quantity, batch, expiry). An empty expiry is sent as an empty
        ' field.
        For i As Integer = 0 To lines.Length - 1 Step 3
            ' The row prefix is built from the triple's position. For i = 0 it is
            ' "gridSalinPesanan$ctl01$" and for i = 3 it is "ctl02$". Because of the fixed "ctl0",
            ' the prefix matches only rows one to nine.
            Dim row As String = "gridSalinPesanan$ctl0" & (i \ 3 + 1) & "$"
            ' Each row's check box is posted as "on" so the row is picked, together with its
            ' quantity, batch and expiry.
            fields.AddRange({row & "_chkPesan", "on", row & "txtQtySisa", lines(i), row & "_txtNoBatch", lines(i + 1), row & "_txtExpired", lines(i + 2)})
        Next
        ' All rows and the Simpan button go out in a single postback. The returned page therefore
        ' shows the saved receipt number, or the refusal message when the save fails.
        page.Submit(fields.ToArray())
        Return page
    End Function

    <Fact>
    Public Sub ReceiptOfTwoOrderLinesIsSavedPostedAndReadBack()
        Dim supplier As String = NewOrder("I12OB01", "VIAL", "1", "10", "I12OB02", "BOX", "100", "5")
        ' Stock in warehouse G01 is read before the receipt, so the check after approval is
        ' relative to whatever earlier tests left.
        Dim before() As Double = {WebPage.Stock("I12OB01", "G01"), WebPage.Stock("I12OB02", "G01")}
        Dim page As WebPage = ReceiveOrder(supplier, "10", "B-OB1", "31-12-2027", "5", "B-OB2", "30-06-2027")
        Dim noTerima As String = page.Field("txtNoPenerimaan")
        Assert.Matches("^TR\d{8}$", noTerima)
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        ' Stock grows by quantity times factor: the VIAL line adds 10 × 1 = 10 and the BOX line
        ' adds 5 × 100 = 500.
        Assert.Equal({before(0) + 10, before(1) + 5 * 100}, {WebPage.Stock("I12OB01", "G01"), WebPage.Stock("I12OB02", "G01")})

        ' A second login reads the receipt back in a fresh session, so nothing comes from the
        ' first page's state. The menu must also link the receipt page.
        Dim again As WebPage = WebPage.LogIn()
        Assert.Contains("href=""" & Receipt & """", again.Html)
        again.Open(Receipt & "?ID=" & noTerima)
        Assert.Contains("Penerimaan ini sudah di-approve.", again.Html)
        Assert.Equal("FK-" & supplier, again.Field("txtNoKirim"))
        ' Whitespace is collapsed to single spaces so one regex can span table cells in line
        ' order.
        Assert.Matches("Seftriakson 1 g.*B-OB1.*31-12-2027.*Ranitidin 150 mg.*B-OB2.*30-06-2027", Regex.Replace(again.Html, "\s+", " "))
        ' The total is in order units at 1,000 each: 10 × 1,000 + 5 × 1,000 = 15,000.00.
        Assert.Equal("15,000.00", again.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub InvoiceNumberOfAPostedReceiptIsCorrected()
        Dim supplier As String = NewOrder("I12OB02", "BOX", "100", "2")
        ' The expiry is left empty. I12OB02 is received without one, unlike I12OB01 in the expiry
        ' test below.
        Dim page As WebPage = ReceiveOrder(supplier, "2", "B-OB3", "")
        Dim noTerima As String = page.Field("txtNoPenerimaan")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        page.Open(Receipt & "?ID=" & noTerima)
        ' The page HTML is entity-decoded before the search, because the link to the correction
        ' window sits inside an encoded script attribute.
        Assert.Contains("NewWindow('/Web/UpdateNoFaktur.aspx?bpb='", WebUtility.HtmlDecode(page.Html))

        ' The correction page is opened directly with the query it needs: receipt number (bpb),
        ' supplier (kds), an empty nms and the current invoice number (nof).
        page.Open("/Web/UpdateNoFaktur.aspx?bpb=" & noTerima & "&kds=" & supplier & "&nms=&nof=FK-" & supplier)
        page.Submit("txtNoFaktur", "FK-BARU", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        page.Open(Receipt & "?ID=" & noTerima)
        ' The corrected invoice number appears as the receipt's txtNoKirim when the receipt is
        ' reopened.
        Assert.Equal("FK-BARU", page.Field("txtNoKirim"))
    End Sub

    <Fact>
    Public Sub ConsignmentReturnOfTwoItemsIsSavedAndReadBack()
        Dim page As WebPage = WebPage.LogIn()
        Assert.Contains("href=""" & Konsinyasi & """", page.Html)
        page.Open(Konsinyasi)
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S02")
        For Each line As String() In {New String() {"I12KS01", "3"}, New String() {"I12KS02", "2"}}
            ' The add-new-row link is found by regex because its ctl index depends on how many
            ' rows the grid already holds.
            page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
            ' The item code's change postback must come before the quantity and Simpan Item, which
            ' are sent in the following postback.
            page.Submit("__EVENTTARGET", "Penerimaan_AddNewRow_txtKodeItem", "Penerimaan_AddNewRow_txtKodeItem", line(0))
            page.Submit("Penerimaan_AddNewRow_txtKuantitas", line(1), "Penerimaan_btnAddNewRow", "Simpan Item")
        Next
        ' Selesai closes the row editing before the toolbar save posts the note.
        page.Submit("Penerimaan_btnDone", "Selesai")
        page.Submit("txtcatatan", "Retur konsinyasi", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noKembali As String = page.Field("txtNoPengembalian")
        ' The return number is "KK" followed by eight digits.
        Assert.Matches("^KK\d{8}$", noKembali)

        Dim again As WebPage = WebPage.LogIn()
        again.Open(Konsinyasi)
        again.Submit("__EVENTTARGET", "txtNoPengembalian", "txtNoPengembalian", noKembali)
        Assert.Equal("Retur konsinyasi", again.Field("txtcatatan"))
        ' The line totals imply unit prices of 400,000 and 150,000: 3 × 400,000 = 1,200,000 and 2
        ' × 150,000 = 300,000.
        Assert.Matches("Benang Jahit Konsinyasi.*1,200,000.00.*Kasa Steril Konsinyasi.*300,000.00", Regex.Replace(again.Html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub StampDutyTypedTwiceIsAddedToTheConsignmentReturnOnce()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Konsinyasi)
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S02")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
        page.Submit("__EVENTTARGET", "Penerimaan_AddNewRow_txtKodeItem", "Penerimaan_AddNewRow_txtKodeItem", "I12KS02")
        page.Submit("Penerimaan_AddNewRow_txtKuantitas", "2", "Penerimaan_btnAddNewRow", "Simpan Item")
        ' 2 × 150,000 = 300,000.00 before any stamp duty is entered.
        Assert.Equal("300,000.00", page.Field("lblTotalAkhir"))
        page.Submit("__EVENTTARGET", "txtMaterai", "txtMaterai", "6000")
        page.Submit("__EVENTTARGET", "txtMaterai", "txtMaterai", "5000")
        ' Only the last value counts: 300,000 + 5,000 = 305,000. Adding both entries would give
        ' 311,000.
        Assert.Equal("305,000.00", page.Field("lblTotalAkhir"))
    End Sub

    <Fact>
    Public Sub ReceivingMoreThanOrderedIsRefusedWhenPosted()
        Dim supplier As String = NewOrder("I12OB02", "BOX", "100", "2")
        Dim page As WebPage = ReceiveOrder(supplier, "2", "B-OB4", "")
        ' The first receipt line is reopened through its edit link, whose ctl index is found by
        ' regex.
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnEdit").Value)
        ' The quantity is raised to 3, one more than the 2 ordered.
        page.Submit("Penerimaan_AddNewRow_txtKuantitas", "3", "Penerimaan_btnAddNewRow", "Simpan Item")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        ' Approval answers with HTTP 500 and carries the message, rather than returning a normal
        ' page.
        Assert.Equal(HttpStatusCode.InternalServerError, page.Status)
        Assert.Contains("Maaf, Ada item pada penerimaan ini Jumlahnya lebih besar dari pesanan dan belum di konfirmasi.", page.Html)
    End Sub

    <Fact>
    Public Sub ReceiptWhoseFactorDiffersFromTheUnitConversionIsNotPostedAndKeepsTheQuantityOnOrder()
        ' The order's box holds 50 tablets where Konversi Satuan says 100: the posting refuses it.
        Dim supplier As String = NewOrder("I12OB02", "BOX", "50", "2")
        Using item As New inventoryItem()
            ' The on-order quantity of I12OB02 is set to a known 100 so the refused posting can be
            ' shown to leave it unchanged.
            item.KdBarang = "I12OB02" : item.Qtyoo = 100
            Assert.True(item.UpdateQtyOnOrder(True))
        End Using
        Dim before As Double = WebPage.Stock("I12OB02", "G01")
        Dim page As WebPage = ReceiveOrder(supplier, "2", "B-OB6", "")
        Dim noTerima As String = page.Field("txtNoPenerimaan")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        ' Stock is unchanged, so the refused posting moved nothing.
        Assert.Equal(before, WebPage.Stock("I12OB02", "G01"))
        page.Open(Receipt & "?ID=" & noTerima)
        Assert.DoesNotContain("Penerimaan ini sudah di-approve.", page.Html)
        page.Open("/Web/secure/master/InventoryItem/MasterItem/masterItem.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", "I12OB02")
        ' The item master still shows 100 on order.
        Assert.Contains("id=""lblQtyOnOrder"">100<", page.Html)
    End Sub

    <Fact>
    Public Sub UnknownOrderLineLeavesNoLineToSave()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Receipt)
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S01")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
        ' A fresh random GUID as the counter matches no order line, so the item code stays empty.
        page.Submit("__EVENTTARGET", "Penerimaan_AddNewRow_txtCounter", "Penerimaan_AddNewRow_txtCounter", Guid.NewGuid().ToString())
        Assert.Equal("", page.Field("Penerimaan_AddNewRow_txtKodeItem"))
        page.Submit("Penerimaan_btnAddNewRow", "Simpan Item")
        Assert.Contains("Kode item harus diisi", page.Html)
        ' No receipt number means nothing was saved.
        Assert.Equal("", page.Field("txtNoPenerimaan"))
    End Sub

    <Fact>
    Public Sub NegativeReceivedQuantityIsRefused()
        Dim supplier As String = NewOrder("I12OB02", "BOX", "100", "2")
        ' A received quantity of -2 is refused before any receipt number is given.
        Dim page As WebPage = ReceiveOrder(supplier, "-2", "B-OB7", "")
        Assert.Contains("Qty Terima harus lebih dari 0 !", page.Html)
        Assert.Equal("", page.Field("txtNoPenerimaan"))
    End Sub

    <Fact>
    Public Sub HeaderDiscountAboveTheTotalIsRefusedWithAMessage()
        Dim page As WebPage = ReceiveOrder(NewOrder("I12OB02", "BOX", "100", "2"), "2", "B-OB8", "")
        ' The discount 999,999,999 exceeds the receipt total of 2 × 1,000 = 2,000.
        page.Submit("__EVENTTARGET", "txtHdDiskonRp", "txtHdDiskonRp", "999999999")
        ' Unlike the over-quantity posting, this refusal comes back as a normal 200 page, with the
        ' field reset to 0.00.
        Assert.Equal(HttpStatusCode.OK, page.Status)
        Assert.Contains("Diskon tidak boleh melebihi jumlah penerimaan !", page.Html)
        Assert.Equal("0.00", page.Field("txtHdDiskonRp"))
    End Sub

    <Fact>
    Public Sub ItemTypedAfterAnOrderLineIsReceivedAtItsPriceAndNotAsBonus()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Receipt)
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S01")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridPenerimaan\$ctl\d+\$_lbtnAddNewRow").Value)
        ' A fixed counter value is chosen before the item is typed.
        page.Submit("__EVENTTARGET", "Penerimaan_AddNewRow_txtCounter", "Penerimaan_AddNewRow_txtCounter", "12000000-0000-0000-0000-000000000001")
        page.Submit("__EVENTTARGET", "Penerimaan_AddNewRow_txtKodeItem", "Penerimaan_AddNewRow_txtKodeItem", "I12OB02")
        page.Submit("Penerimaan_AddNewRow_txtKuantitas", "2", "Penerimaan_btnAddNewRow", "Simpan Item")
        ' Two units appear as 100,000.00, i.e. 50,000 per unit.
        Assert.Contains(">100,000.00<", page.Html)
        ' No bonus check box in the page carries the checked attribute.
        Assert.DoesNotMatch("_chkBonus""[^>]*checked", page.Html)
    End Sub

    <Fact>
    Public Sub ItemThatNeedsAnExpiryDateIsNotReceivedWithoutOne()
        Dim supplier As String = NewOrder("I12OB01", "VIAL", "1", "4")
        ' The empty expiry for I12OB01 is refused, while the first test's receipt of the same item
        ' with an expiry was saved.
        Dim page As WebPage = ReceiveOrder(supplier, "4", "B-OB5", "")
        Assert.Contains("Maaf, Item dengan Kode I12OB01 harus diisi tgl expirednya karena telah ditentukan pada master item", page.Html)
    End Sub

    <Fact>
    Public Sub ConsignmentCopyWithNoLinePickedIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(Konsinyasi)
        page.Submit("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "I12S02")
        page.Submit("btnSalinFaktur", "Salin Faktur")
        ' Salin Faktur lists the supplier's consignment items, but none is ticked before Simpan.
        Assert.Contains("Kasa Steril Konsinyasi", page.Html)
        page.Submit("btnSaveFaktur", "Simpan")
        Assert.Contains("Anda belum memilih Barang konsinyasi yang akan dikembalikan !", page.Html)
    End Sub

    <Fact>
    Public Sub InvoiceNumberWithoutAReceiptIsNotSaved()
        Dim page As WebPage = WebPage.LogIn()
        ' Without a bpb query the receipt number stays empty, so the save is refused.
        page.Open("/Web/UpdateNoFaktur.aspx")
        page.Submit("txtNoFaktur", "FK-TANPA", "__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.Contains(">No. Penerimaan harus diisi</span>", page.Html)
    End Sub
End Class
