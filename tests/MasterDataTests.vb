Imports Xunit

''' <summary>
''' The master-data pages, driven over HTTP as a user would: add a record, find it in the
''' page's list, open it, change it, delete it, and the code's message for a required field left empty.
''' </summary>
Public Class MasterDataTests
    ''' <summary>
    ''' Common path of the item pages below.
    ''' </summary>
    Private Const Item As String = "/Web/secure/master/InventoryItem/"

    ''' <summary>
    ''' Each test logs in afresh, so no page state carries over from one test to the next.
    ''' </summary>
    Private Shared Function Open(ByVal path As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        page.Open(path)
        Return page
    End Function

    ''' <summary>Clicks the image button of a grid row: "grid$ctl01$__ibtnDelete".</summary>
    Friend Shared Sub ClickImage(ByVal page As WebPage, ByVal name As String)
        ' An image button posts its click as name.x and name.y coordinates, and ASP.NET raises the
        ' click from those fields, so values of 1 are enough.
        page.PostBack(name & ".x", "1", name & ".y", "1")
    End Sub

    <Fact>
    Public Sub WarehouseAndItsLocationsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open("/Web/secure/master/GudangLokasi/gudang.aspx")
        ' Typing the code posts back with the text box as event target, which loads the warehouse
        ' if one exists. Saving comes as a separate postback after it.
        page.PostBack("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "T51")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaGudang", "Gudang Tes", "txtAmmGudang", "0.00")
        page.PostBack("__EVENTTARGET", "gridLokasi$ctl00$lbtnAddNewRow")
        ' The location form posts its fields with the save button. The grid must then list the new
        ' location by name.
        page.PostBack("Lokasi_AddNewRow_txtKodeLokasi", "R1", "Lokasi_AddNewRow_txtNamaLokasi", "Rak Satu", "Lokasi_btnAddNewRow", "Simpan Lokasi")
        Assert.Contains("Rak Satu", page.Html)
        ' ctl00 of the grid holds the add link, so ctl01 is the first data row.
        page.PostBack("__EVENTTARGET", "gridLokasi$ctl01$_lbtnEdit")
        page.PostBack("Lokasi_AddNewRow_txtNamaLokasi", "Rak Dua", "Lokasi_btnAddNewRow", "Simpan Lokasi")
        Assert.Contains("Rak Dua", page.Html)
        ClickImage(page, "gridLokasi$ctl01$__ibtnDelete")
        ' The delete goes through the row's image button, and the renamed location must leave the
        ' grid.
        Assert.DoesNotContain("Rak Dua", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "T51")
        ' Saved names are shown in capitals. After the delete, entering the code again must not
        ' show the uppercase name.
        Assert.DoesNotContain("GUDANG TES", page.Html)
    End Sub

    <Fact>
    Public Sub WarehouseNeedsAName()
        Dim page As WebPage = Open("/Web/secure/master/GudangLokasi/gudang.aspx")
        ' A code with an empty name must be stopped by the required-name message.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtKodeGudang", "T52", "txtNamaGudang", "")
        Assert.Contains("Nama gudang harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub ItemGetsACodeItsActiveIngredientAndIndicationAndIsChangedAndDeleted()
        Dim page As WebPage = Open(Item & "MasterItem/masterItem.aspx")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaItem", "Ibuprofen 400 mg", "ddlSatuanKecil", "TAB", "ddlSatuanBesar", "BOX")
        ' The page gives the item its code on save. The regex reads it from the txtKodeItem input:
        ' three capital letters and seven digits. An empty match means no code was given.
        Dim code As String = Text.RegularExpressions.Regex.Match(page.Html, "value=""([A-Z]{3}\d{7})""[^>]*name=""txtKodeItem""").Groups(1).Value
        Assert.NotEqual("", code)
        ' Active ingredients and indications have separate add links and save buttons; those of
        ' the second grid end in 1.
        page.PostBack("__EVENTTARGET", "dgZatAktif$ctl00$lbtnAddNewRow")
        page.PostBack("AddNewRow_txtKodeZatAktif", "ZA01", "btnAddNewRow", "Simpan Zat Aktif")
        page.PostBack("__EVENTTARGET", "dgIndikasi$ctl00$lbtnAddNewRow1")
        page.PostBack("AddNewRow_txtKodeIndikasi", "IN02", "btnAddNewRow1", "Simpan Indikasi")
        Assert.Contains(">ZA01<", page.Html)
        Assert.Contains(">IN02<", page.Html)
        ' After the rename, entering the code again reloads the item from the database, so the new
        ' name shown in capitals proves the update was stored.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaItem", "Ibuprofen 200 mg")
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", code)
        Assert.Contains("IBUPROFEN 200 MG", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", code)
        ' After the delete, reloading by code must no longer show the item.
        Assert.DoesNotContain("IBUPROFEN 200 MG", page.Html)
    End Sub

    <Fact>
    Public Sub ItemNeedsAName()
        Dim page As WebPage = Open(Item & "MasterItem/masterItem.aspx")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaItem", "")
        Assert.Contains("Nama item harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub UnitConversionsAreAddedSmallUnitFirstChangedAndDeleted()
        ' The item is passed in the query string as i.
        Dim page As WebPage = Open(Item & "MasterItem/konversi_satuan.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "BOX")
        page.PostBack("AddNewRow_txtFaktor", "100", "btnAddNewRow", "Simpan")
        ' A larger unit saved before the small unit is refused with the message that the
        ' small-unit conversion is missing.
        Assert.Contains("Maaf, Konversi Satuan Kecil Anda Belum Ada.", page.Html)
        ' The page is opened again to start clean, then TAB is added with factor 1 and BOX with
        ' factor 100.
        page = Open(Item & "MasterItem/konversi_satuan.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "TAB")
        page.PostBack("AddNewRow_txtFaktor", "1", "btnAddNewRow", "Simpan")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "BOX")
        page.PostBack("AddNewRow_txtFaktor", "100", "btnAddNewRow", "Simpan")
        Assert.Contains(">BOX<", page.Html)
        ' ctl02 is the second data row, BOX after TAB. Select reopens it in the form.
        page.PostBack("__EVENTTARGET", "gridKonvSat$ctl02$_lbtnSelect")
        ' Saving with only a production code changes that field of the selected row.
        page.PostBack("AddNewRow_txtKdProduksi", "KP-BOX", "btnAddNewRow", "Simpan")
        Assert.Contains(">KP-BOX<", page.Html)
        page.PostBack("__EVENTTARGET", "gridKonvSat$ctl02$_lbtnSelect")
        ' Selecting the row again and saving factor 50 must show 50 in the grid.
        page.PostBack("AddNewRow_txtFaktor", "50", "btnAddNewRow", "Simpan")
        Assert.Contains(">50<", page.Html)
        ClickImage(page, "gridKonvSat$ctl02$__ibtnDelete")
        Assert.DoesNotContain(">BOX<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        ' Saving with an empty unit code must give the required-code message.
        page.PostBack("AddNewRow_txtKodeSatuan", "", "btnAddNewRow", "Simpan")
        Assert.Contains("Kode satuan harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub UnitConversionsOfTheSecondPageAreAddedChangedAndDeleted()
        ' Unlike the first conversion page, BTL is added here without a small unit first and shows
        ' at once.
        Dim page As WebPage = Open(Item & "MasterItem/konvsat2.aspx?i=CTM0000002")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("AddNewRow_txtKodeSatuan", "BTL", "btnAddNewRow", "Simpan")
        Assert.Contains(">BTL<", page.Html)
        page.PostBack("__EVENTTARGET", "gridKonvSat$ctl01$_lbtnSelect")
        page.PostBack("AddNewRow_txtFaktor", "24", "btnAddNewRow", "Simpan")
        Assert.Contains(">24<", page.Html)
        ' ctl01 is the only data row here, so its delete button removes BTL.
        ClickImage(page, "gridKonvSat$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">BTL<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("AddNewRow_txtKodeSatuan", "", "btnAddNewRow", "Simpan")
        Assert.Contains("Kode satuan harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub SubstituteIsAddedAndDeleted()
        Dim page As WebPage = Open(Item & "MasterItem/SubstitusiObat.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        ' The substitute code is typed with its own postback before the save.
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeBrgGen", "AddNewRow_txtKodeBrgGen", "CTM0000002")
        page.PostBack("btnAddNewRow", "Simpan")
        Assert.Contains(">CTM0000002<", page.Html)
        ClickImage(page, "gridGenerik$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">CTM0000002<", page.Html)
        ' Saving with an empty substitute code must give the required message.
        page.PostBack("btnAddNewRow", "Simpan", "AddNewRow_txtKodeBrgGen", "")
        Assert.Contains("Kode item substitusi harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseContractIsAddedAndOpenedAgain()
        Dim page As WebPage = Open(Item & "MasterItem/KontrakSupplierItem.aspx?i=AMO0000001")
        page.PostBack("__EVENTTARGET", "gridKontrakPembelian$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "S02")
        ' Dates go into the calendars' inner text boxes as day-month-year. The grid then shows the
        ' amount with thousands separators and two decimals.
        page.PostBack("calTglMulai$txtDate", "01-02-2026", "calTglAkhir$txtDate", "31-12-2026", "txtNilaiKontrak", "750000", "txtDiskonTunai", "1", "btnSave", "Simpan")
        Assert.Contains("750,000.00", page.Html)
        ' RowOf finds the contract row by its shown amount, so the test does not depend on the
        ' row's position.
        page.PostBack("__EVENTTARGET", RowOf(page, "gridKontrakPembelian", "750,000.00") & "$_lbtnEdit")
        ' Edit loads the supplier name and the amount back into the form fields.
        Assert.Equal("PT MITRA MEDIKA", page.Field("txtNamaSupplier"))
        Assert.Equal("750,000.00", page.Field("txtNilaiKontrak"))
        ' Clearing the supplier code and saving must be refused with the required-code message.
        page.PostBack("btnSave", "Simpan", "txtKodeSupplier", "")
        Assert.Contains("Kode supplier harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "gridKontrakPembelian$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "S02")
        ' With a new add form open, the old contract is deleted and a new amount saved. Only the
        ' new amount may remain listed.
        page.PostBack("__EVENTTARGET", RowOf(page, "gridKontrakPembelian", "750,000.00") & "$_lbtnDelete")
        page.PostBack("calTglMulai$txtDate", "01-02-2026", "calTglAkhir$txtDate", "31-12-2026", "txtNilaiKontrak", "820000", "txtDiskonTunai", "1", "btnSave", "Simpan")
        Assert.DoesNotContain("750,000.00", page.Html)
        Assert.Contains("820,000.00", page.Html)
    End Sub

    <Fact>
    Public Sub MonthlyUsageIsAddedChangedAndDeleted()
        ' The page reached after login must not link to the usage page; it is opened here only by
        ' its path.
        Assert.DoesNotContain("MasterItem/Pemakaian.aspx", WebPage.LogIn().Html)
        Dim page As WebPage = Open(Item & "MasterItem/Pemakaian.aspx?i=CTM0000001")
        ' The warehouse comes first; location, month and year are chosen from drop-downs.
        page.PostBack("__EVENTTARGET", "txtGudang", "txtGudang", "G01")
        page.PostBack("__EVENTTARGET", "dgPemakaian$ctl00$lbtnAddNewRow")
        page.PostBack("ddlLokasi", "L01", "ddlBulan", "03", "ddlTahun", "2026", "txtPemakaian", "150", "btnAddNewRow", "Simpan")
        Assert.Contains(">150<", page.Html)
        ' Editing the first data row changes the usage from 150 to 175.
        page.PostBack("__EVENTTARGET", "dgPemakaian$ctl01$_lbtnEdit")
        page.PostBack("ddlLokasi", "L01", "ddlBulan", "03", "ddlTahun", "2026", "txtPemakaian", "175", "btnAddNewRow", "Simpan")
        Assert.Contains(">175<", page.Html)
        ClickImage(page, "dgPemakaian$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">175<", page.Html)
    End Sub

    <Fact>
    Public Sub DosageInstructionIsAddedChangedAndDeletedAndNeedsAName()
        Dim page As WebPage = Open(Item & "AturanPakai/aturanpakai.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeAturan", "txtKodeAturan", "T3X1")
        ' The first save creates the rule and the second updates the same code. New clears the
        ' form, and entering the code reloads the name in capitals.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "3 x sehari 1", "txtKetAturan", "sesudah makan")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "3 x sehari 2")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "txtKodeAturan", "txtKodeAturan", "T3X1")
        Assert.Contains("3 X SEHARI 2", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "")
        ' Saving an empty name must be refused.
        Assert.Contains("Nama aturan pakai harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeAturan", "txtKodeAturan", "T3X1")
        ' After the delete, entering the code again still shows the form, since the code box is
        ' present, but no stored rule.
        Assert.Contains("name=""txtKodeAturan""", page.Html)
        Assert.DoesNotContain("3 X SEHARI", page.Html)
    End Sub

    <Fact>
    Public Sub PackagingFeeAndItsBandsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "Embalace/kemasan.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeKemasan", "txtKodeKemasan", "TK1")
        ' An empty packaging name is refused even with an item given.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaKemasan", "", "txtKodeBarang", "CTM0000001")
        Assert.Contains("Nama kemasan harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaKemasan", "Pot Salep", "txtKodeBarang", "CTM0000001", "txtHargaSatuan", "0.00")
        page.PostBack("__EVENTTARGET", "gridKemasan$ctl00$lbtnAddNewRow")
        ' A band from 1 to 10 at 500; the grid shows prices with four decimals.
        page.PostBack("txtJmlMinimum", "1", "txtJmlMaximum", "10", "txtHarga", "500", "btnAddNewRow", "Simpan Baris")
        Assert.Contains("500.0000", page.Html)
        page.PostBack("__EVENTTARGET", "gridKemasan$ctl01$_lbtnEdit")
        ' Editing the first band changes its price to 750.
        page.PostBack("txtHarga", "750", "btnAddNewRow", "Simpan Baris")
        Assert.Contains("750.0000", page.Html)
        ClickImage(page, "gridKemasan$ctl01$__ibtnDelete")
        Assert.DoesNotContain("750.0000", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeKemasan", "txtKodeKemasan", "TK1")
        ' Deleting the packaging and entering its code again must not show its name.
        Assert.DoesNotContain("POT SALEP", page.Html)
    End Sub

    <Fact>
    Public Sub FormulaAndItsLinesAreAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "Formula/Formula.aspx")
        ' Saving with no formula item must be refused first.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtKodeBarang", "")
        Assert.Contains("Kode item formula harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "txtKodeBarang", "txtKodeBarang", "CTM0000002")
        page.PostBack("__EVENTTARGET", "gridFormulaDt$ctl00$lbtnAddNewRow")
        ' Typing the ingredient code fills in its name and unit. The asserts check code, name and
        ' unit in the grid row.
        page.PostBack("__EVENTTARGET", "txtFldKdBarang", "txtFldKdBarang", "CTM0000001")
        page.PostBack("txtFldQtyPakai", "2", "FormulaDt_btnAddNewRow", "Simpan Bahan")
        Assert.Contains(">CTM0000001<", page.Html)
        Assert.Contains(">CTM SALEP<", page.Html)
        Assert.Contains(">TAB<", page.Html)
        page.PostBack("__EVENTTARGET", "gridFormulaDt$ctl01$_lbtnEdit")
        page.PostBack("txtFldQtyPakai", "3", "FormulaDt_btnAddNewRow", "Simpan Bahan")
        ' Editing the first line changes its quantity from 2 to 3.
        Assert.Contains(">3<", page.Html)
        ClickImage(page, "gridFormulaDt$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">CTM0000001<", page.Html)
    End Sub

    <Fact>
    Public Sub MarkupTableAndItsBandsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open("/Web/secure/master/MarkUp/markup.aspx")
        ' The markup code box limits input to five characters.
        Assert.Matches("maxlength=""5""[^>]*name=""txtKodeMarkup"" ", page.Html)
        page.PostBack("__EVENTTARGET", "txtKodeMarkup", "txtKodeMarkup", "TMU")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNmMarkup", "")
        Assert.Contains("Nama markup harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNmMarkup", "Markup Tes")
        page.PostBack("__EVENTTARGET", "gridMarkUp$ctl00$lbtnAddNewRow")
        ' A band from 0 to 50000 at 25 percent.
        page.PostBack("txtFldMinimum", "0", "txtFldMaximum", "50000", "txtFldPersen", "25", "MarkUpdt_btnAddNewRow", "Simpan Baris")
        Assert.Contains(">25<", page.Html)
        page.PostBack("__EVENTTARGET", "gridMarkUp$ctl01$_lbtnEdit")
        ' Editing the first band changes its percentage to 30.
        page.PostBack("txtFldPersen", "30", "MarkUpdt_btnAddNewRow", "Simpan Baris")
        Assert.Contains(">30<", page.Html)
        ClickImage(page, "gridMarkUp$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">30<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeMarkup", "txtKodeMarkup", "TMU")
        ' The deleted markup must not come back when its code is entered again.
        Assert.DoesNotContain("MARKUP TES", page.Html)
    End Sub
    <Fact>
    Public Sub EmployeesDependantsAreListed()
        ' Opened for employee P0001, the page shows the employee's name and grade in read-only
        ' fields and the dependants in its list.
        Dim page As WebPage = Open("/Web/secure/Parameter/Masterdata/pegawai/tanggungan.aspx?np=P0001")
        Assert.Equal("AHMAD SANTOSO", page.Field("txtNmPegawai"))
        Assert.Equal("PENATA MUDA", page.Field("txtNmGolongan"))
        Assert.Contains("SITI AMINAH", page.Html)
        Assert.Contains("BUDI SANTOSO", page.Html)
    End Sub

    ' --- rop, tarifObat, MatriksSupplierItem, AnggotaInstansi ---
    Private Const Rop As String = "/Web/secure/master/ROP/rop.aspx?g=G01&l=L01"
    ''' <summary>
    ''' The query strings carry what each page opens on: warehouse and location for reorder points,
    ''' and a service code for the drug tariff.
    ''' </summary>
    Private Const Tarif As String = "/Web/secure/master/TarifObat/tarifObat.aspx?p=TND0001"
    Private Const Matriks As String = "/Web/secure/master/MatriksSupplierItem.aspx"
    Private Const Anggota As String = "/Web/secure/master/AnggotaInstansi.aspx"
    ''' <summary>The letter Q of a search list: the items QNN0000511 and QNP0000512 of the stand-in.</summary>
    Private Const LetterQ As String = "listSearch$ctl16$lbtnSearch"

    ''' <summary>The name of the grid row that shows the text, e.g. "gridROP$ctl03".</summary>
    Friend Shared Function RowOf(ByVal page As WebPage, ByVal grid As String, ByVal shown As String) As String
        ' Singleline lets the dot cross line breaks, so each <tr> up to the first </tr> after it
        ' is one match. A row counts only if it holds a control name of the grid and the text; for
        ' example, a row with gridROP$ctl03$_lbtnSelect and the item code gives "gridROP$ctl03".
        For Each row As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(page.Html, "<tr.*?</tr>", Text.RegularExpressions.RegexOptions.Singleline)
            Dim name As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(row.Value, grid & "\$ctl\d+")
            If name.Success AndAlso row.Value.Contains(shown) Then Return name.Value
        Next
        ' When no row matches, "none" makes the later postback name a control that does not exist,
        ' so the next assert fails instead of RowOf throwing.
        Return "none"
    End Function

    <Fact>
    Public Sub ReorderPointsAreAddedFromTheCheckListAndOneByOneChangedAndDeleted()
        Dim page As WebPage = Open(Rop)
        Assert.Contains("LOKASI APOTEK", page.Html)
        ' Clicking Q fills the check list with items starting with that letter.
        page.PostBack("__EVENTTARGET", LetterQ)
        Dim row As String = RowOf(page, "gridCheckROP", "QNN0000511")
        ' A ticked row posts its checkbox as "on" with its minimum and maximum stock, and the
        ' check-list save stores it.
        page.PostBack(row & "$_chkPesan", "on", row & "$_txtStockMin", "10", row & "$_txtStockMax", "100", "btnSave", "Simpan Pilihan")
        ' The second item goes through the one-by-one add form instead.
        page.PostBack("__EVENTTARGET", "lBtnAddNewRow")
        page.PostBack("__EVENTTARGET", "ROP_AddNewRow_txtKodeBarang", "ROP_AddNewRow_txtKodeBarang", "QNP0000512")
        Assert.Contains("QUINAPRIL 10 MG", page.Html)
        page.PostBack("ROP_AddNewRow_txtStockMin", "5", "ROP_AddNewRow_txtStockMax", "50", "ROP_btnAddNewRow", "Simpan")
        ' Reloading the list shows both items, the first with its maximum of 100 in two decimals.
        page.PostBack("__EVENTTARGET", "lBtnLihatData")
        Assert.Contains("QUININE SULFATE 200 MG", page.Html)
        Assert.Contains(">100.00<", page.Html)
        ' Selecting the row opens it in the add form, where only the maximum is changed, to 75.
        page.PostBack("__EVENTTARGET", RowOf(page, "gridROP", "QNP0000512") & "$_lbtnSelect")
        page.PostBack("ROP_AddNewRow_txtStockMax", "75", "ROP_btnAddNewRow", "Simpan")
        page.PostBack("__EVENTTARGET", "lBtnLihatData")
        Assert.Contains(">75.00<", page.Html)
        ' The list is reloaded after each delete, and each row name is looked up again, since the
        ' rows of the list change.
        ClickImage(page, RowOf(page, "gridROP", "QNP0000512") & "$__ibtnDelete")
        page.PostBack("__EVENTTARGET", "lBtnLihatData")
        ClickImage(page, RowOf(page, "gridROP", "QNN0000511") & "$__ibtnDelete")
        page.PostBack("__EVENTTARGET", "lBtnLihatData")
        Assert.DoesNotContain("QNP0000512", page.Html)
        Assert.DoesNotContain("QNN0000511", page.Html)
    End Sub

    <Fact>
    Public Sub ReorderPointCheckListNeedsATickedItem()
        Dim page As WebPage = Open(Rop)
        page.PostBack("__EVENTTARGET", LetterQ)
        ' Saving with nothing ticked must be refused.
        page.PostBack("btnSave", "Simpan Pilihan")
        Assert.Contains("Maaf, Anda belum memilih item untuk ROP!", page.Html)
    End Sub

    <Fact>
    Public Sub DrugsOfAServiceAreAddedFromTheCheckListChangedAndDeleted()
        Dim page As WebPage = Open(Tarif)
        Assert.Contains("PEMASANGAN INFUS", page.Html)
        page.PostBack("__EVENTTARGET", LetterQ)
        Dim first As String = RowOf(page, "gridCheckTarifObat", "QNN0000511")
        Dim second As String = RowOf(page, "gridCheckTarifObat", "QNP0000512")
        ' Both rows are ticked, with quantities 2 and 1.
        page.PostBack(first & "$_chkPesan", "on", first & "$_txtQty", "2", second & "$_chkPesan", "on", second & "$_txtQty", "1", "btnSave", "Simpan Pilihan")
        Assert.Contains("QUININE SULFATE 200 MG", page.Html)
        Assert.Contains("QUINAPRIL 10 MG", page.Html)
        page.PostBack("__EVENTTARGET", RowOf(page, "gridTarifObat", "QNN0000511") & "$_lbtnSelect")
        ' Quantity 3 and unit BOX are saved for the selected row.
        page.PostBack("ROP_AddNewRow_txtQty", "3", "AddNewRow_ddlSatuan", "BOX", "ROP_btnAddNewRow", "Simpan")
        ' The regex requires the item code, then 3, then BOX, in that order in the page.
        Assert.Matches("QNN0000511(.|\n)*>3<(.|\n)*>BOX<", page.Html)
        ClickImage(page, RowOf(page, "gridTarifObat", "QNN0000511") & "$__ibtnDelete")
        ClickImage(page, RowOf(page, "gridTarifObat", "QNP0000512") & "$__ibtnDelete")
        Assert.DoesNotContain("QNN0000511", page.Html)
        Assert.DoesNotContain("QNP0000512", page.Html)
    End Sub

    <Fact>
    Public Sub DrugTariffCheckListNeedsATickedItem()
        Dim page As WebPage = Open(Tarif)
        page.PostBack("__EVENTTARGET", LetterQ)
        page.PostBack("btnSave", "Simpan Pilihan")
        Assert.Contains("Anda belum memilih item !", page.Html)
    End Sub

    <Fact>
    Public Sub SupplierItemMatrixIsFilledFromTheCheckListAndAnItemDeleted()
        Dim page As WebPage = Open(Matriks)
        ' The supplier must be set before the add link opens the check list.
        page.PostBack("__EVENTTARGET", "txtSupplier", "txtSupplier", "S02")
        Assert.Contains("PT MITRA MEDIKA", page.Html)
        page.PostBack("__EVENTTARGET", "gridMatriksSupplier$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", LetterQ)
        Dim first As String = RowOf(page, "gridCheckList", "QNN0000511")
        Dim second As String = RowOf(page, "gridCheckList", "QNP0000512")
        ' PPN is ticked only on the first row. Prices and discounts then show in the matrix grid.
        page.PostBack(first & "$_chkPesan", "on", first & "$_txtHarga", "120000", first & "$_txtDiskon", "5", first & "$_chkPPN", "on",
                      second & "$_chkPesan", "on", second & "$_txtHarga", "180000", second & "$_txtDiskon", "0", "btnSave", "Simpan Pilihan")
        Assert.Contains("120,000.00", page.Html)
        Assert.Contains("180,000.00", page.Html)
        ' Each delete removes its own row, found by item code.
        ClickImage(page, RowOf(page, "gridMatriksSupplier", "QNP0000512") & "$__ibtnDelete")
        Assert.DoesNotContain("180,000.00", page.Html)
        ClickImage(page, RowOf(page, "gridMatriksSupplier", "QNN0000511") & "$__ibtnDelete")
        Assert.DoesNotContain("QNN0000511", page.Html)
    End Sub

    <Fact>
    Public Sub SupplierItemMatrixCheckListOpensOnTheItemsOfLetterA()
        Dim page As WebPage = Open(Matriks)
        page.PostBack("__EVENTTARGET", "txtSupplier", "txtSupplier", "S02")
        page.PostBack("__EVENTTARGET", "gridMatriksSupplier$ctl00$lbtnAddNewRow")
        ' Without a letter clicked, the check list opens on items starting with A.
        Assert.Contains("AMOXICILLIN 500 MG", page.Html)
    End Sub

    <Fact>
    Public Sub SupplierItemMatrixNeedsASupplierAndATickedItem()
        Dim page As WebPage = Open(Matriks)
        ' With no supplier and nothing ticked, the save must be refused with the item message.
        page.PostBack("__EVENTTARGET", "gridMatriksSupplier$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", LetterQ)
        page.PostBack("btnSave", "Simpan Pilihan")
        Assert.Contains("Anda belum memilih item !", page.Html)
        page = Open(Matriks)
        page.PostBack("__EVENTTARGET", "gridMatriksSupplier$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", LetterQ)
        Dim row As String = RowOf(page, "gridCheckList", "QNN0000511")
        ' A ticked item with an empty supplier must be refused with the required-supplier message.
        page.PostBack(row & "$_chkPesan", "on", row & "$_txtHarga", "1", "btnSave", "Simpan Pilihan", "txtSupplier", "")
        Assert.Contains("Kode supplier harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub InstitutionMembersAreAddedFoundChangedAndDeleted()
        Dim page As WebPage = Open(Anggota)
        page.PostBack("__EVENTTARGET", "txtkdinstansi", "txtkdinstansi", "I02")
        Assert.Contains("PT KARYA MANDIRI", page.Html)
        ' The page gives the member number on save. The regex reads it from the
        ' txtNoAnggotaInstansi input.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNoMembership", "M-9001", "txtNamaAnggota", "Rina Kusuma", "txtnorm", "00001234")
        Dim parent As String = Text.RegularExpressions.Regex.Match(page.Html, "value=""(\d+)""[^>]*name=""txtNoAnggotaInstansi""").Groups(1).Value
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "txtkdinstansi", "txtkdinstansi", "I02")
        ' The second member is linked to the first as its parent before saving.
        page.PostBack("__EVENTTARGET", "txtNoAnggotaParent", "txtNoAnggotaParent", parent)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNoMembership", "M-9002", "txtNamaAnggota", "Dimas Kusuma", "txtnorm", "00001235", "ddlStatusHubungan", "02")
        ' Opening the parent through its number link must list the child under the related
        ' members.
        page.PostBack("__EVENTTARGET", RowOf(page, "grdAnggotaInstansi", "Rina Kusuma") & "$lbtnNoAnggotaInstansi")
        Assert.Matches("Anggota terkait(.|\n)*Dimas Kusuma", page.Html)
        ' Renaming the opened parent must show the new name in the grid.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAnggota", "Rina Kusumawati")
        Assert.Contains(">Rina Kusumawati<", page.Html)
        ' The parent is deleted first, then the child, after which no member of that family name
        ' remains.
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", RowOf(page, "grdAnggotaInstansi", "Dimas Kusuma") & "$lbtnNoAnggotaInstansi")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        Assert.DoesNotContain("Kusuma", page.Html)
    End Sub

    <Fact>
    Public Sub MemberCannotBeItsOwnParent()
        Dim page As WebPage = Open(Anggota)
        page.PostBack("__EVENTTARGET", "txtkdinstansi", "txtkdinstansi", "I01")
        page.PostBack("__EVENTTARGET", "txtNoAnggotaInstansi", "txtNoAnggotaInstansi", "2612010001")
        Assert.Contains("HENDRA WIJAYA", page.Html)
        ' Using the member's own number as parent is refused with the message.
        page.PostBack("__EVENTTARGET", "txtNoAnggotaParent", "txtNoAnggotaParent", "2612010001")
        Assert.Contains("No. Anggota Parent Tidak Boleh Sama Dengan No. Anggota Instansi", page.Html)
    End Sub

    <Fact>
    Public Sub MemberNumberCounterGoesOnPastNineThousandNineHundredNinetyNine()
        ' A fresh institution means the one member inserted below is the only one the counter
        ' sees.
        Dim institution As String = "N" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
        Using a As New DRAVANIX.BussinessRules.AnggotaInstansi()
            ' The seeded number ends in 10000, a counter already past four digits.
            a.Norm = "00009999" : a.KdInstansi = institution : a.NoAnggotaInst = "26113010000" : a.NamaAnggota = "Anggota Ke-10000"
            Assert.True(a.Insert())
        End Using
        Dim page As WebPage = Open(Anggota)
        page.PostBack("__EVENTTARGET", "txtkdinstansi", "txtkdinstansi", institution)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNoMembership", "M-9003", "txtNamaAnggota", "Sari Wulandari", "txtnorm", "00001236")
        ' The next number must be today's date as yyMMdd followed by 10001, so the counter keeps
        ' counting past 9999 instead of wrapping or being cut to four digits.
        Assert.Matches("value=""" & Date.Now.ToString("yyMMdd") & "10001""[^>]*name=""txtNoAnggotaInstansi""", page.Html)
    End Sub
End Class
