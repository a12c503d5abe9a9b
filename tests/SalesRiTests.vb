Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Inpatient prescription sales and the work list: the registration picker opens resepri;
''' on resepri and on the second entry ResepRi2 (through its picker) lines are added, one is voided,
''' the prescription is saved, posted, read back, voided and unposted, recalculated and printed, and
''' an unknown item is refused; the work list opens the prescription screen of a job order, registers
''' an appointment and edits an order. Data: the stand-in's section "inpatient prescription sales (RI)".
''' </summary>
Public Class SalesRiTests
    ''' <summary>
    ''' RI is the folder of the first inpatient entry and its registration list, RI2 that of the
    ''' second entry and its picker, and WL the work list page.
    ''' </summary>
    Private Const RI As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/"
    Private Const RI2 As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/InformasiResepRI/"
    Private Const WL As String = "/Web/secure/transaksi/Pelayanan/PenjualanResep/WorkList.aspx"

    ''' <summary>Adds a line through the add-row panel of the grid (resepri and ResepRi2 alike).</summary>
    Private Shared Sub AddLine(ByVal page As WebPage, ByVal code As String, ByVal quantity As String)
        ' The add-row link id varies with the grid's rows, so the first matching link in the
        ' current HTML is used.
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", code)
        ' Every line gets the usage rule 3X1 along with its quantity, and the save button takes
        ' the panel's values.
        page.Submit("AddNewRow_txtJumlahObat", quantity, "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
    End Sub

    ''' <summary>resepri of a registration as the picker's row opens it, with the given lines.</summary>
    Friend Shared Function Sale(ByVal noReg As String, ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        ' This is the query a picker row builds: nr carries the registration, the other parameters
        ' stay empty, and app is RI_.
        page.Open(RI & "resepri.aspx?nr=" & noReg & "&nb=&no=&kl=&nt=&app=RI_")
        ' Lines are code/quantity pairs. ("CFT0000801","2","OMZ0000802","3") runs i = 0 and 2, and
        ' no pairs give a sale page with no lines.
        For i As Integer = 0 To lines.Length - 2 Step 2
            AddLine(page, lines(i), lines(i + 1))
        Next
        page.Submit("btnDone", "Selesai")
        Return page
    End Function

    ''' <summary>ResepRi2 of a registration as its picker opens it, with the given lines.</summary>
    Private Shared Function SecondEntry(ByVal noReg As String, ByVal ParamArray lines() As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(RI2 & "ResepRi_SelReg2.aspx")
        ' jf = rbtnReg chooses lookup by registration number before OK is pressed.
        page.Submit("jf", "rbtnReg", "txtNoReg", noReg, "btnOk", "OK")
        For i As Integer = 0 To lines.Length - 2 Step 2
            AddLine(page, lines(i), lines(i + 1))
        Next
        page.Submit("btnDone", "Selesai")
        Return page
    End Function

    Private Shared Function Posted(ByVal page As WebPage) As Boolean
        ' The posted state is read from the bold POSTED marker the page renders, not from a field.
        Return page.Html.Contains("<b>POSTED</b>")
    End Function

    ''' <summary>A quantity typed in the add-row panel works out the line's result and total; another location
    ''' shows the item's stock there (warehouse G15 of the report data: VIT0000152 holds 80 at L15B).</summary>
    Friend Shared Sub QuantityAndLocationFillTheAddRow(ByVal page As WebPage, Optional ByVal item As String = "PCT0000701")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", item)
        ' 10 of PCT0000701 gives a result of 10.00 and a total of 10,000.00, so the line is priced
        ' at 1,000.00 each.
        page.Submit("__EVENTTARGET", "AddNewRow_txtJumlahObat", "AddNewRow_txtJumlahObat", "10")
        Assert.Equal("10.00", page.Field("AddNewRow_Hasil"))
        Assert.Equal("10,000.00", page.Field("AddNewRow_txtTotal"))
        ' The warehouse is switched to G15 and VIT0000152 is picked there. Choosing location L15B
        ' then makes the panel show that location's stock.
        page.Submit("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "G15")
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "VIT0000152")
        page.Submit("__EVENTTARGET", "ddlLokasi", "ddlLokasi", "L15B")
        Assert.Contains("id=""AddNewRow_QtyStock"">80.00<", page.Html)
    End Sub

    <Fact>
    Public Sub PickerListsTheInpatientsAndOpensTheSaleOfARegistration()
        Dim page As WebPage = WebPage.LogIn()
        Assert.Contains("href=""/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/ResepRawatInap.aspx""", page.Html)
        page.Open(RI & "ResepRawatInap.aspx")
        Assert.Contains("resepri.aspx?nr=RI8-REG01&amp;nb=", page.Html)
        ' Typing a registration and pressing BtnNoReg must take the page to that registration's
        ' sale.
        page.Submit("txtNoReg", "RI8-REG02", "BtnNoReg", "Buka")
        Assert.Contains("/resepri.aspx?nr=RI8-REG02", page.Url)
        Assert.Contains("Dewi Lestari", page.Html)
    End Sub

    <Fact>
    Public Sub InpatientSaleOfTwoLinesIsSavedPostedAndReadBack()
        Dim page As WebPage = Sale("RI8-REG01", "CFT0000801", "2", "OMZ0000802", "3")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = page.Field("txtNoResep")
        Assert.True(Posted(page))

        Dim again As WebPage = WebPage.LogIn()
        ' Opened with every parameter empty, the page is loaded by prescription number alone and
        ' must fill the registration from the stored sale.
        again.Open(RI & "resepri.aspx?nr=&nb=&no=&kl=&nt=&app=RI")
        again.Submit("__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        Assert.Equal("RI8-REG01", again.Field("txtNoReg"))
        ' 34,000.00 covers 2 CFT0000801 and 3 OMZ0000802. With OMZ0000802 at 3,000.00 each, as the
        ' voiding test shows, the two CFT0000801 come to 25,000.00.
        Assert.Equal("34,000.00", again.Field("lblTotal"))
        Assert.Contains("CEFTRIAXONE 1 G INJ", again.Html)
        Assert.Contains("OMEPRAZOLE 20 KAP", again.Html)
        Assert.True(Posted(again))
        ' A list row with the prescription number and no receipt number opens that prescription.
        again.Open(RI & "resepri.aspx?nr=RI8-REG01&nb=&no=&kl=&nt=" & noResep & "&app=RI")
        Assert.Equal(noResep, again.Field("txtNoResep"))
        Assert.Equal("34,000.00", again.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub LineIsVoidedFromTheSale()
        Dim page As WebPage = Sale("RI8-REG02", "CFT0000801", "1", "OMZ0000802", "4")
        ' The first delete button in the grid belongs to the first line, CEFTRIAXONE, and it is
        ' posted with .x/.y coordinates.
        page.Submit(Regex.Match(page.Html, "gridResep\$ctl\d+\$__ibtnDelete").Value & ".x", "1", Regex.Match(page.Html, "gridResep\$ctl\d+\$__ibtnDelete").Value & ".y", "1")
        Assert.DoesNotContain("CEFTRIAXONE 1 G INJ", page.Html)
        ' What remains is 4 OMZ0000802 at 3,000.00 = 12,000.00.
        Assert.Equal("12,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub PostedSaleIsVoidedAndUnposted()
        Dim page As WebPage = Sale("RI8-REG01", "OMZ0000802", "1")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.True(Posted(page))
        ' Void clears the posting and approving posts it again. Unposting then clears it once
        ' more, and the approve link is offered again.
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnVoid")
        Assert.False(Posted(page))
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Assert.True(Posted(page))
        page.Submit("btnUnposting", "Batal Posting")
        Assert.False(Posted(page))
        Assert.Contains("CSSToolbar$lbtnApprove", page.Html)
    End Sub

    <Fact>
    Public Sub RecalculationTakesTheItemsSalePrice()
        Dim page As WebPage = Sale("RI8-REG01", "CFT0000801", "2")
        Assert.Equal("25,000.00", page.Field("lblTotal"))
        ' Recalculation replaces the 12,500.00 each the line was entered with by the item's sale
        ' price of 12,000.00, so 2 × 12,000.00 = 24,000.00.
        page.Submit("btnReCalculate", "Hitung Ulang")
        Assert.Equal("24,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub PostedSalePrintsNotaCopyAndLabelsAndOpensThePayment()
        Dim page As WebPage = Sale("RI8-REG02", "OMZ0000802", "2")
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = page.Field("txtNoResep")
        ' A posted sale links to the cashier page with its number and jnjual=RI.
        Assert.Contains("/byrBebas2.aspx?i=" & noResep & "&amp;jnjual=RI", page.Html)
        page.Submit("rdbCetakan", "ctkNotaResep", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        ' Each print choice opens a report preview whose par holds the URL-encoded, quoted
        ' prescription number. The copy adds the user admin as a second quoted parameter.
        Assert.Contains("PrintPreview.aspx?rpt=89027&par=%27" & noResep & "%27", page.Html)
        page.Submit("rdbCetakan", "ctkSalinanResep", "btnRightPanelPrint.x", "1", "btnRightPanelPrint.y", "1")
        Assert.Contains("PrintPreview.aspx?rpt=89029&par=%27" & noResep & "%27%2c%27admin%27", page.Html)
        ' rdbEtiket selects LABEL8, which is written to the spool file of that name.
        page.Submit("rdbEtiket", "LABEL8", "btnRightPanelPrintEtiket.x", "1", "btnRightPanelPrintEtiket.y", "1")
        Dim spool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "spool", "LABEL8")
        Assert.Contains("^FO430,21^FD" & noResep & "^FS", File.ReadAllText(spool))
        ' The extra instruction has its own line above the doctor's, and the external-use marker is printed.
        Dim label As String = File.ReadAllText(spool).Substring(File.ReadAllText(spool).LastIndexOf(noResep))
        Assert.Contains("^FO2,211^FD", label)
        Assert.Contains("^FO400,191^FD", label)
        ' Every field, a line of the 22-dot font from its origin, ends within the label's length (^LL).
        For Each field As Match In Regex.Matches(label, "\^FO\d+,(\d+)")
            ' The label length is the last ^LL in the file, because RightToLeft finds it first.
            ' The field at y 211 needs 211 + 22 = 233 dots to fit.
            Assert.InRange(CInt(field.Groups(1).Value) + 22, 0, CInt(Regex.Match(File.ReadAllText(spool), "\^LL(\d+)", RegexOptions.RightToLeft).Groups(1).Value))
        Next
        Dim luar As String = Path.Combine(Path.GetDirectoryName(spool), "ETIKET-LUAR-RI")
        ' The external-use file's length before printing, or 0 if it does not exist yet, marks
        ' where the new output starts.
        Dim printed As Long = If(File.Exists(luar), New FileInfo(luar).Length, 0)
        page.Submit("btnObatDalamLuar", "Etiket Obat Dalam/Luar")
        ' Only the text appended by this print is searched for the item.
        Assert.Contains("OMEPRAZOLE 20 KAP", File.ReadAllText(luar).Substring(CInt(printed)))
    End Sub

    <Fact>
    Public Sub LineWithAnUnknownItemIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(RI & "resepri.aspx?nr=RI8-REG01&nb=&no=&kl=&nt=&app=RI_")
        AddLine(page, "XXX0000899", "1")
        Assert.Contains("Maaf, Kuantitas barang anda kurang atau sama dengan nol", page.Html)
    End Sub

    <Fact>
    Public Sub QuantityAndLocationFillTheAddRowOfTheSale()
        ' Sale with no lines gives an empty resepri page, checked with the default item
        ' PCT0000701.
        QuantityAndLocationFillTheAddRow(Sale("RI8-REG01"))
    End Sub

    <Fact>
    Public Sub QuantityAndLocationFillTheAddRowOfTheSecondEntry()
        QuantityAndLocationFillTheAddRow(SecondEntry("RI8-REG01"))
    End Sub

    <Fact>
    Public Sub SecondEntrySavesPostsAndReadsBackAtTheClassPrice()
        Dim page As WebPage = SecondEntry("RI8-REG02", "PCM0000803", "2", "CFT0000801", "1")
        ' On the second entry PCM0000803 shows 1,650.00 for this registration's class. The
        ' 15,300.00 read back is 2 × 1,650.00 = 3,300.00 plus 12,000.00 for the CFT0000801.
        Assert.Contains("1,650.00", page.Html)
        ' On this page, saving alone leaves the sale posted.
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnSave")
        Dim noResep As String = page.Field("txtNoResep")
        Assert.True(Posted(page))

        Dim again As WebPage = WebPage.LogIn()
        Assert.Contains("href=""/Web/secure/transaksi/Pelayanan/PenjualanResep/InformasiResepRI/ResepRi_SelReg2.aspx""", again.Html)
        again.Open(RI2 & "ResepRi_SelReg2.aspx")
        ' jf = rbtnRsp switches the picker to lookup by prescription number.
        again.Submit("jf", "rbtnRsp", "txtNoResep", noResep, "btnOk", "OK")
        Assert.Equal("RI8-REG02", again.Field("txtNoReg"))
        Assert.Equal("15,300.00", again.Field("lblTotal"))
        Assert.True(Posted(again))
    End Sub

    <Fact>
    Public Sub SecondEntryVoidsALineAndUnpostsTheSale()
        Dim page As WebPage = SecondEntry("RI8-REG01", "PCM0000803", "1", "OMZ0000802", "1")
        ' For RI8-REG01 the same item shows 1,320.00, a different class price.
        Assert.Contains("1,320.00", page.Html)
        page.Submit(Regex.Match(page.Html, "gridResep\$ctl\d+\$__ibtnDelete").Value & ".x", "1", Regex.Match(page.Html, "gridResep\$ctl\d+\$__ibtnDelete").Value & ".y", "1")
        ' Voiding the first line, PCM0000803, leaves one OMZ0000802 at 3,000.00.
        Assert.Equal("3,000.00", page.Field("lblTotal"))
        page.Submit("__EVENTTARGET", "CSSToolbar$lbtnSave")
        Assert.True(Posted(page))
        page.Submit("btnUnposting", "Batal Posting")
        Assert.False(Posted(page))
    End Sub

    <Fact>
    Public Sub SecondEntryRefusesAnUnknownItem()
        Dim page As WebPage = SecondEntry("RI8-REG01")
        AddLine(page, "XXX0000899", "1")
        Assert.Contains("Maaf, Kuantitas barang anda kurang atau sama dengan nol", page.Html)
    End Sub

    <Fact>
    Public Sub SecondEntryTakesAnEmptyRecipeCountAsNoFeeAndOneDispensing()
        Dim page As WebPage = SecondEntry("RI8-REG01")
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridResep\$ctl\d+\$__lbtnAddNewRow").Value)
        page.Submit("__EVENTTARGET", "AddNewRow_txtKodeBarang", "AddNewRow_txtKodeBarang", "PCT0000701")
        ' An empty recipe count is posted as its own change event, and the recipe packaging price
        ' must then read 0.00.
        page.Submit("__EVENTTARGET", "AddNewRow_txtJumlahR", "AddNewRow_txtJumlahR", "")
        Assert.Contains("id=""AddNewRow_lblHargaKemasanR"">0.00<", page.Html)
        page.Submit("__EVENTTARGET", "AddNewRow_txtJumlahObat", "AddNewRow_txtJumlahObat", "10")
        Assert.Equal("10.00", page.Field("AddNewRow_Hasil"))
        ' Saving with the empty count still adds the line: 10 at 1,000.00 = 10,000.00, with no
        ' recipe fee added.
        page.Submit("AddNewRow_txtJumlahR", "", "AddNewRow_txtAturanPakai", "3X1", "btnAddNewRow", "Simpan Item")
        Assert.Equal("10,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub SecondEntryPickerRefusesAnEmptyOrUnknownRegistration()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(RI2 & "ResepRi_SelReg2.aspx")
        page.Submit("jf", "rbtnReg", "txtNoReg", "", "btnOk", "OK")
        Assert.Contains("No. Registrasi Belum diisi, proses tidak bisa dilanjutkan", page.Html)
        ' After the empty registration is refused, the change event on the box with an unknown
        ' number must give a different message.
        page.Submit("__EVENTTARGET", "txtNoReg", "txtNoReg", "RI8-NOSUCH")
        Assert.Contains("Nomor Registrasi yang diisi tidak ada.", page.Html)
    End Sub

    <Fact>
    Public Sub WorkListListsTheJobOrdersAndOpensThePrescriptionScreen()
        Dim page As WebPage = WebPage.LogIn()
        Assert.Contains("href=""/Web/secure/transaksi/Pelayanan/PenjualanResep/WorkList.aspx""", page.Html)
        page.Open(WL)
        Assert.Contains("JO8-0001", page.Html)
        Assert.Contains("JO8-0002", page.Html)
        ' The link sits in a script call. The pattern takes the address up to the HTML-encoded
        ' apostrophe (&#39;), and HtmlDecode turns each &amp; back into &.
        Dim link As String = WebUtility.HtmlDecode(Regex.Match(page.Html, "(/Web/[^']*resepri\.aspx\?nr=RI8-REG01.*?)&#39;").Groups(1).Value)
        Assert.Equal("/Web/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=RI8-REG01&nb=RI8-B0001&no=JO8-0001&kl=FAR&nt=&app=RI", link)
        page.Open(link)
        ' The opened sale must show the job order it came from.
        Assert.Equal("JO8-0001", page.Field("txtNoJO"))
        Assert.Contains("Hartono Wijaya", page.Html)
    End Sub

    <Fact>
    Public Sub WorkListRegistersAnAppointment()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(WL)
        ' The appointment add-row link is found in the page, since its control id depends on the
        ' rows listed.
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridInformasiPasien\$ctl\d+\$__lbtnAddNewRowAppointment").Value)
        ' The record number's change event fills the patient name.
        page.Submit("__EVENTTARGET", "txtNoRM", "txtNoRM", "RM8-0001")
        Assert.Equal("Hartono", page.Field("txtNmPasien"))
        page.Submit("txtJamRencana", "15:30", "txtCatatanKlinis", "Kontrol apotek 8", "btnSaveApp", "Simpan")
        ' The saved appointment must show the record number, one cell, then MD in the next cell.
        Assert.Matches("RM8-0001</td><td>[^<]*</td><td>MD</td>", page.Html)
        Assert.Contains("Kontrol apotek 8", page.Html)
    End Sub

    <Fact>
    Public Sub WorkListEditsAnOrder()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(WL)
        ' Row ctl02 is the second job order, JO8-0002.
        page.Submit("__EVENTTARGET", "gridInformasiPasien$ctl02$_lbtnEdit")
        Assert.Equal("JO8-0002", page.Field("Edit_txtNoJO"))
        Assert.Equal("Dewi", page.Field("Edit_txtNmPasien"))
        page.Submit("Edit_txtJamRencana", "13:45", "Edit_btnSave", "Simpan")
        ' The list is reopened so the edited time is read from the stored order.
        page.Open(WL)
        page.Submit("__EVENTTARGET", "gridInformasiPasien$ctl02$_lbtnEdit")
        Assert.Equal("13:45", page.Field("Edit_txtJamRencana"))
    End Sub

    <Fact>
    Public Sub WorkListServicedFlagIsSetAndClearedAgain()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(WL)
        ' Each click on the first row's link flips its serviced flag, so the count of serviced
        ' rows goes to 1 and then back to 0.
        page.Submit("__EVENTTARGET", "gridInformasiPasien$ctl01$_lbtnUpdateIsService")
        Assert.Equal("1", page.Field("txtTotalSudahDilayani"))
        page.Submit("__EVENTTARGET", "gridInformasiPasien$ctl01$_lbtnUpdateIsService")
        Assert.Equal("0", page.Field("txtTotalSudahDilayani"))
    End Sub

    <Fact>
    Public Sub WorkListAppointmentWithoutAMedicalRecordIsRefused()
        Dim page As WebPage = WebPage.LogIn()
        page.Open(WL)
        page.Submit("__EVENTTARGET", Regex.Match(page.Html, "gridInformasiPasien\$ctl\d+\$__lbtnAddNewRowAppointment").Value)
        page.Submit("txtJamRencana", "15:30", "btnSaveApp", "Simpan")
        Assert.Contains("No. RM harus diisi", page.Html)
    End Sub
End Class
