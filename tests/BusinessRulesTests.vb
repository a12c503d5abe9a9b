Imports System.Data.SqlClient
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports Xunit

''' <summary>
''' Rules of the business-rule members, through the SQL Server stand-in: the
''' posting dispatch of History, the billing voucher numbers and the item price lookup.
''' </summary>
Public Class BusinessRulesTests
    ''' <summary>
    ''' Runs a stored procedure only for its side effect. It uses the same connection string the
    ''' program reads, so rows seeded here are the ones the business classes see. The parameters are
    ''' attached before the connection opens, and Using closes it even when the call throws.
    ''' </summary>
    Private Shared Sub Execute(ByVal procName As String, ByVal ParamArray parameters() As SqlParameter)
        Using cn As New SqlConnection(HisConfiguration.ConnectionString), cmd As New SqlCommand(procName, cn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddRange(parameters)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataTable from a stored procedure. The data adapter opens and closes the connection
    ''' itself, so no Open call is needed here. It is Friend so other test classes can read rows the
    ''' same way.
    ''' </summary>
    Friend Shared Function Rows(ByVal procName As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
        Dim table As New DataTable
        Using cn As New SqlConnection(HisConfiguration.ConnectionString), cmd As New SqlCommand(procName, cn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddRange(parameters)
            Using adapter As New SqlDataAdapter(cmd)
                adapter.Fill(table)
            End Using
        End Using
        Return table
    End Function

    <Fact>
    Public Sub PostingTypeOfTheReturnPageReachesThePrescriptionReturnPosting()
        ' The time of day to the millisecond keeps the voucher number apart between runs. The same
        ' string also serves as the item code, so the stock rows read afterwards belong to this
        ' test alone.
        Dim noBukti As String = "RT" & DateTime.Now.ToString("HHmmssfff")
        ' The return is of posted prescription RJ10-0001 of the data file.
        Execute("spfm_ReturResepHd_Insert", New SqlParameter("@nobukti", noBukti), New SqlParameter("@kdgudang", "G01"), New SqlParameter("@kdlokasi", "L01"), New SqlParameter("@buktirsp", "RJ10-0001"))
        ' One return line of 3 units. After posting, the balance of that item at warehouse G01,
        ' location L01 must be exactly these 3.
        Execute("spfm_ReturResepDt_Insert", New SqlParameter("@nobukti", noBukti), New SqlParameter("@kdbarang", noBukti), New SqlParameter("@qtysatuan", 3.0))
        Using history As New History
            ' DoPosting chooses its posting from the transaction type. Passing returresep must
            ' reach the prescription-return posting, and True means that posting went through.
            Assert.True(history.DoPosting(transType.returresep, noBukti))
        End Using
        Dim stock As DataTable = Rows("spfm_SaldoInventoryByGdLokasi", New SqlParameter("@skdBarang", noBukti), New SqlParameter("@skdgudang", "G01"), New SqlParameter("@skdlokasi", "L01"))
        ' Rows(0) assumes the balance procedure answers a row once the posting has written stock.
        Assert.Equal(3.0, CDbl(stock.Rows(0)("saldo")))
    End Sub

    <Fact>
    Public Sub ReturnOfAPrescriptionThatIsNotThereIsNotPosted()
        Dim noBukti As String = "RX" & DateTime.Now.ToString("HHmmssfff")
        ' Same header and line as the posted case, but the header points at a prescription number
        ' the data does not hold, so the posting must refuse.
        Execute("spfm_ReturResepHd_Insert", New SqlParameter("@nobukti", noBukti), New SqlParameter("@kdgudang", "G01"), New SqlParameter("@kdlokasi", "L01"), New SqlParameter("@buktirsp", "XX10-9999"))
        Execute("spfm_ReturResepDt_Insert", New SqlParameter("@nobukti", noBukti), New SqlParameter("@kdbarang", noBukti), New SqlParameter("@qtysatuan", 3.0))
        Using history As New History
            Assert.False(history.DoPosting(transType.returresep, noBukti))
        End Using
        ' Having no balance row at all shows the refused posting wrote nothing to stock, not
        ' merely a zero.
        Assert.Equal(0, Rows("spfm_SaldoInventoryByGdLokasi", New SqlParameter("@skdBarang", noBukti), New SqlParameter("@skdgudang", "G01"), New SqlParameter("@skdlokasi", "L01")).Rows.Count)
    End Sub

    <Fact>
    Public Sub ReplacementWhoseRemainingBalanceIsMissingIsNotPosted()
        ' The stand-in's validation of a replacement answers no row, so no balance is left to replace.
        Dim noBukti As String = "GR" & DateTime.Now.ToString("HHmmssfff")
        ' The header is saved unposted, so after the refused posting its posting flag must still
        ' read False.
        Execute("spfm_PenggantianRetur_Insert", New SqlParameter("@nobukti", noBukti), New SqlParameter("@posting", False))
        Using history As New History
            Assert.False(history.DoPosting(transType.penggantianBarangRetur, noBukti))
        End Using
        Assert.False(CBool(Rows("spfm_PenggantianRetur_Select", New SqlParameter("@nobukti", noBukti)).Rows(0)("posting")))
    End Sub

    <Fact>
    Public Sub PurchaseReturnOfOneItemOnTwoLinesIsCheckedAgainstTheStockOnce()
        ' Stock 3; two lines of 2 each pass alone but take 4 together.
        Dim noRetur As String = "RP" & DateTime.Now.ToString("HHmmssff")
        ' Puts 3 units into stock under an item code equal to the return number, at the same
        ' warehouse and location the return draws from.
        Execute("spfm_History_Insert", New SqlParameter("@kdtransaksi", "1007"), New SqlParameter("@notransaksi", noRetur), New SqlParameter("@kdgudang", "G01"), New SqlParameter("@kdlokasi", "L01"), New SqlParameter("@kdbarang", noRetur), New SqlParameter("@qtymasuk", 3.0))
        Execute("spfm_ReturPembHD_Insert", New SqlParameter("@noretur", noRetur), New SqlParameter("@kdgudang", "G01"), New SqlParameter("@kdlokasi", "L01"))
        ' Two lines of 2 for one item. Each fits in the stock of 3 on its own, but together they
        ' need 4. A check line by line would pass, so the posting must fail only if it totals the
        ' item.
        For line As Integer = 1 To 2
            Execute("spfm_ReturPembDT_Insert", New SqlParameter("@noretur", noRetur), New SqlParameter("@kdbarang", noRetur), New SqlParameter("@qty", 2.0), New SqlParameter("@faktor", 1.0))
        Next
        Using history As New History
            Assert.False(history.DoPosting(transType.returpembelian, noRetur))
        End Using
        Dim stock As DataTable = Rows("spfm_SaldoInventoryByGdLokasi", New SqlParameter("@skdBarang", noRetur), New SqlParameter("@skdgudang", "G01"), New SqlParameter("@skdlokasi", "L01"))
        ' The stock stays at 3, which shows neither line was posted on its own.
        Assert.Equal(3.0, CDbl(stock.Rows(0)("saldo")))
    End Sub

    <Fact>
    Public Sub BillingVoucherNumbersOfOneDayFollowEachOther()
        Using history As New History
            ' A fixed transaction date makes the date part of the number known. Each read through
            ' the indexer with "RD_" hands out the next number for that prefix and date.
            history.tglTransaksi = New DateTime(2031, 1, 15)
            Dim first As String = history("RD_").Value
            Dim second As String = history("RD_").Value
            Assert.StartsWith("402310115", first)
            ' After the first nine characters comes a four-digit counter that must rise by one: if
            ' first ends in 0007, second must end in 0008. CInt drops the leading zeros and the
            ' "0000" format puts them back.
            Assert.Equal("402310115" & (CInt(first.Substring(9)) + 1).ToString("0000"), second)
        End Using
    End Sub

    <Fact>
    Public Sub ItemPriceTakesEachComponentFromItsColumn()
        ' Only the item and the price columns: the pages' price look-ups match on the item alone.
        Execute("sprs_ItemPrice_Insert", New SqlParameter("@itemID", "TPRICE01"), New SqlParameter("@BasePrice", 1000D), _
                New SqlParameter("@Price", 1250D), New SqlParameter("@DeductiblePrice", 50D), New SqlParameter("@Discount", 25D))
        ' Only the item code decides the price row here. Each assert then maps one stored column:
        ' Price to komptr1, DeductiblePrice to komptr1sl, BasePrice to dkomptr1 and Discount to
        ' komptr1bb.
        Dim itemPrice As Price = Price.GetItemPrice("", "FM_", "TPRICE01", "FMRJ_", "FAR", "K1", "I01", DateTime.Now, "", "", "")
        Assert.Equal(1250D, itemPrice.komptr1)
        Assert.Equal(50D, itemPrice.komptr1sl)
        Assert.Equal(1000D, itemPrice.dkomptr1)
        Assert.Equal(25D, itemPrice.komptr1bb)
    End Sub

    <Fact>
    Public Sub MemberPackageDiscountsTheOutpatientPrice()
        ' Registration RJ21-0001 of member M21-0001, whose package takes 10% off AMO0000001.
        Dim itemPrice As Price = CommonFunction_.GetPriceObatRJalan("RJ21-0001", "AMO0000001")
        Assert.Equal(10D, itemPrice.pdiskon)
        ' With a 10 percent discount the discount amount is a tenth of the price; for example, a
        ' price of 5000 must give 500 in komptr1bb.
        Assert.Equal(itemPrice.komptr1 / 10, itemPrice.komptr1bb)
    End Sub

    <Fact>
    Public Sub ReturnLineUpdateStoresItsPackagingQuantity()
        Dim noBukti As String = "RK" & DateTime.Now.ToString("HHmmssfff")
        ' The line is inserted with a packaging quantity of 1, using the s- and f-prefixed
        ' parameter names this procedure is called with here.
        Execute("spfm_ReturResepDt_Insert", New SqlParameter("@snobukti", noBukti), New SqlParameter("@skdbarang", noBukti), New SqlParameter("@fqtykemasr", 1.0))
        Using line As New returResepDT
            line.Nobukti = noBukti : line.Kdbarang = noBukti : line.QtyKemasR = 2.0
            ' Update finds its row by the counter Guid the database gave it, so that Guid is read
            ' back before the update.
            line.Counter = CType(Rows("spfm_ReturResepDt_SelectByNoBukti", New SqlParameter("@snobukti", noBukti)).Rows(0)("counter"), Guid)
            Assert.True(line.Update())
        End Using
        ' Reading back 2 shows Update wrote QtyKemasR itself.
        Assert.Equal(2.0, CDbl(Rows("spfm_ReturResepDt_SelectByNoBukti", New SqlParameter("@snobukti", noBukti)).Rows(0)("qtykemasr")))
    End Sub

    <Fact>
    Public Sub ConsignmentReturnHeaderKeepsItsReceiptNumber()
        ' Below the numbers the page gives (KK26120000 and on), so the next number stays as it was.
        Dim noKembali As String = "KK00" & DateTime.Now.ToString("HHmmss")
        ' Inserts the header with a receipt number, then selects it by key into a fresh object.
        ' The value checked must therefore come from the database, not from the object in memory.
        Using header As New KonsinyasiBackHd
            header.nokembali = noKembali : header.NoTerima = "KT-TERIMA"
            Assert.True(header.Insert())
        End Using
        Using header As New KonsinyasiBackHd
            header.nokembali = noKembali
            header.SelectOne()
            ' After SelectOne the properties hold the values of the row, read through .Value.
            Assert.Equal("KT-TERIMA", header.NoTerima.Value)
        End Using
    End Sub

    <Fact>
    Public Sub FormulaHeaderKeepsItsSmallUnit()
        Dim kdFormula As String = "TF" & DateTime.Now.ToString("HHmmssff")
        ' Same insert-then-reselect round trip, so SatuanKC must survive the save and the load.
        Using formula As New formulaHd
            formula.KdFormula = kdFormula : formula.Keterangan = "FORMULA TES" : formula.SatuanKC = "TAB"
            Assert.True(formula.Insert())
        End Using
        Using formula As New formulaHd
            formula.KdFormula = kdFormula
            formula.SelectOne()
            Assert.Equal("TAB", formula.SatuanKC.Value)
        End Using
    End Sub

    <Fact>
    Public Sub StockBalancesAreSelectedByTheirYearAndMonth()
        Dim item As String = "HS" & DateTime.Now.ToString("HHmmssff")
        ' Balances of two months in one year for the same item. Selecting month 02 must give only
        ' one row for that item, which shows the filter uses both year and month.
        For Each bulan As String In {"01", "02"}
            Execute("spfm_HistorySaldo_Insert", New SqlParameter("@tahun", "2031"), New SqlParameter("@bulan", bulan), New SqlParameter("@kdbarang", item))
        Next
        Using saldo As New HistorySaldo
            saldo.Tahun = "2031" : saldo.Bulan = "02"
            ' DataTable.Select keeps only this test's item, since other rows of that year and
            ' month may exist.
            Assert.Equal(1, saldo.SelectByTahunBulan().Select("kdbarang = '" & item & "'").Length)
        End Using
    End Sub

    <Fact>
    Public Sub PrescriptionHistoryListsThePrescriptionHistory()
        ' A row as the outpatient posting writes it.
        Dim noResep As String = "HR" & DateTime.Now.ToString("HHmmssff")
        ' Writes the row through the procedure the outpatient posting uses; SelectAll must then
        ' list it.
        Execute("spfm_HistoryResep_InsertPenjualanRJ", New SqlParameter("@sNotransaksiHis", noResep))
        Using history As New HistoryResep
            Assert.Equal(1, history.SelectAll().Select("NotransaksiHis = '" & noResep & "'").Length)
        End Using
    End Sub
End Class
