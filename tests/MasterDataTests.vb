Imports Xunit

''' <summary>
''' The master-data pages (issue 5), driven over HTTP as a user would: add a record, find it in the
''' page's list, open it, change it, delete it, and the code's message for a required field left empty.
''' </summary>
Public Class MasterDataTests
    Private Const Item As String = "/Web/secure/master/InventoryItem/"

    Private Shared Function Open(ByVal path As String) As WebPage
        Dim page As New WebPage()
        page.Open("/Web/Login.aspx")
        page.PostBack("txtUserID", "admin", "btnLogin", "Login")
        page.Open(path)
        Return page
    End Function

    ''' <summary>Clicks the image button of a grid row: "grid$ctl01$__ibtnDelete".</summary>
    Private Shared Sub ClickImage(ByVal page As WebPage, ByVal name As String)
        page.PostBack(name & ".x", "1", name & ".y", "1")
    End Sub

    <Fact>
    Public Sub WarehouseAndItsLocationsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open("/Web/secure/master/GudangLokasi/gudang.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "T51")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaGudang", "Gudang Tes", "txtAmmGudang", "0.00")
        page.PostBack("__EVENTTARGET", "gridLokasi$ctl00$lbtnAddNewRow")
        page.PostBack("Lokasi_AddNewRow_txtKodeLokasi", "R1", "Lokasi_AddNewRow_txtNamaLokasi", "Rak Satu", "Lokasi_btnAddNewRow", "Simpan Lokasi")
        Assert.Contains("Rak Satu", page.Html)
        page.PostBack("__EVENTTARGET", "gridLokasi$ctl01$_lbtnEdit")
        page.PostBack("Lokasi_AddNewRow_txtNamaLokasi", "Rak Dua", "Lokasi_btnAddNewRow", "Simpan Lokasi")
        Assert.Contains("Rak Dua", page.Html)
        ClickImage(page, "gridLokasi$ctl01$__ibtnDelete")
        Assert.DoesNotContain("Rak Dua", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeGudang", "txtKodeGudang", "T51")
        Assert.DoesNotContain("GUDANG TES", page.Html)
    End Sub

    <Fact>
    Public Sub WarehouseNeedsAName()
        Dim page As WebPage = Open("/Web/secure/master/GudangLokasi/gudang.aspx")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtKodeGudang", "T52", "txtNamaGudang", "")
        Assert.Contains("Nama gudang harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub ItemGetsACodeItsActiveIngredientAndIndicationAndIsChangedAndDeleted()
        Dim page As WebPage = Open(Item & "MasterItem/masterItem.aspx")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaItem", "Ibuprofen 400 mg", "ddlSatuanKecil", "TAB", "ddlSatuanBesar", "BOX")
        Dim code As String = Text.RegularExpressions.Regex.Match(page.Html, "value=""([A-Z]{3}\d{7})""[^>]*name=""txtKodeItem""").Groups(1).Value
        Assert.NotEqual("", code)
        page.PostBack("__EVENTTARGET", "dgZatAktif$ctl00$lbtnAddNewRow")
        page.PostBack("AddNewRow_txtKodeZatAktif", "ZA01", "btnAddNewRow", "Simpan Zat Aktif")
        page.PostBack("__EVENTTARGET", "dgIndikasi$ctl00$lbtnAddNewRow1")
        page.PostBack("AddNewRow_txtKodeIndikasi", "IN02", "btnAddNewRow1", "Simpan Indikasi")
        Assert.Contains(">ZA01<", page.Html)
        Assert.Contains(">IN02<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaItem", "Ibuprofen 200 mg")
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", code)
        Assert.Contains("IBUPROFEN 200 MG", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeItem", "txtKodeItem", code)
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
        Dim page As WebPage = Open(Item & "MasterItem/konversi_satuan.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "BOX")
        page.PostBack("AddNewRow_txtFaktor", "100", "btnAddNewRow", "Simpan")
        Assert.Contains("Maaf, Konversi Satuan Kecil Anda Belum Ada.", page.Html)
        page = Open(Item & "MasterItem/konversi_satuan.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "TAB")
        page.PostBack("AddNewRow_txtFaktor", "1", "btnAddNewRow", "Simpan")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeSatuan", "AddNewRow_txtKodeSatuan", "BOX")
        page.PostBack("AddNewRow_txtFaktor", "100", "btnAddNewRow", "Simpan")
        Assert.Contains(">BOX<", page.Html)
        page.PostBack("__EVENTTARGET", "gridKonvSat$ctl02$_lbtnSelect")
        page.PostBack("AddNewRow_txtFaktor", "50", "btnAddNewRow", "Simpan")
        Assert.Contains(">50<", page.Html)
        ClickImage(page, "gridKonvSat$ctl02$__ibtnDelete")
        Assert.DoesNotContain(">BOX<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("AddNewRow_txtKodeSatuan", "", "btnAddNewRow", "Simpan")
        Assert.Contains("Kode satuan harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub UnitConversionsOfTheSecondPageAreAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "MasterItem/konvsat2.aspx?i=CTM0000002")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("AddNewRow_txtKodeSatuan", "BTL", "btnAddNewRow", "Simpan")
        Assert.Contains(">BTL<", page.Html)
        page.PostBack("__EVENTTARGET", "gridKonvSat$ctl01$_lbtnSelect")
        page.PostBack("AddNewRow_txtFaktor", "24", "btnAddNewRow", "Simpan")
        Assert.Contains(">24<", page.Html)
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
        page.PostBack("__EVENTTARGET", "AddNewRow_txtKodeBrgGen", "AddNewRow_txtKodeBrgGen", "CTM0000002")
        page.PostBack("btnAddNewRow", "Simpan")
        Assert.Contains(">CTM0000002<", page.Html)
        ClickImage(page, "gridGenerik$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">CTM0000002<", page.Html)
        page.PostBack("btnAddNewRow", "Simpan", "AddNewRow_txtKodeBrgGen", "")
        Assert.Contains("Kode item substitusi harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub PurchaseContractIsAddedAndAnExistingOneOpened()
        Dim page As WebPage = Open(Item & "MasterItem/KontrakSupplierItem.aspx?i=AMO0000001")
        page.PostBack("__EVENTTARGET", "gridKontrakPembelian$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", "txtKodeSupplier", "txtKodeSupplier", "S02")
        page.PostBack("calTglMulai$txtDate", "01-02-2026", "calTglAkhir$txtDate", "31-12-2026", "txtNilaiKontrak", "750000", "txtDiskonTunai", "1", "btnSave", "Simpan")
        Assert.Contains("750,000.00", page.Html)
        page.PostBack("__EVENTTARGET", "gridKontrakPembelian$ctl01$_lbtnEdit")
        Assert.Contains("PT SUMBER FARMA", page.Html)
        page.PostBack("btnSave", "Simpan", "txtKodeSupplier", "")
        Assert.Contains("Kode supplier harus diisi", page.Html)
    End Sub

    <Fact>
    Public Sub MonthlyUsageIsAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "MasterItem/Pemakaian.aspx?i=CTM0000001")
        page.PostBack("__EVENTTARGET", "txtGudang", "txtGudang", "G01")
        page.PostBack("__EVENTTARGET", "dgPemakaian$ctl00$lbtnAddNewRow")
        page.PostBack("ddlLokasi", "L01", "ddlBulan", "03", "ddlTahun", "2026", "txtPemakaian", "150", "btnAddNewRow", "Simpan")
        Assert.Contains(">150<", page.Html)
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
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "3 x sehari 1", "txtKetAturan", "sesudah makan")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "3 x sehari 2")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnNew")
        page.PostBack("__EVENTTARGET", "txtKodeAturan", "txtKodeAturan", "T3X1")
        Assert.Contains("3 X SEHARI 2", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaAturan", "")
        Assert.Contains("Nama aturan pakai harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeAturan", "txtKodeAturan", "T3X1")
        Assert.Contains("name=""txtKodeAturan""", page.Html)
        Assert.DoesNotContain("3 X SEHARI", page.Html)
    End Sub

    <Fact>
    Public Sub PackagingFeeAndItsBandsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "Embalace/kemasan.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeKemasan", "txtKodeKemasan", "TK1")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaKemasan", "", "txtKodeBarang", "CTM0000001")
        Assert.Contains("Nama kemasan harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNamaKemasan", "Pot Salep", "txtKodeBarang", "CTM0000001", "txtHargaSatuan", "0.00")
        page.PostBack("__EVENTTARGET", "gridKemasan$ctl00$lbtnAddNewRow")
        page.PostBack("txtJmlMinimum", "1", "txtJmlMaximum", "10", "txtHarga", "500", "btnAddNewRow", "Simpan Baris")
        Assert.Contains("500.0000", page.Html)
        page.PostBack("__EVENTTARGET", "gridKemasan$ctl01$_lbtnEdit")
        page.PostBack("txtHarga", "750", "btnAddNewRow", "Simpan Baris")
        Assert.Contains("750.0000", page.Html)
        ClickImage(page, "gridKemasan$ctl01$__ibtnDelete")
        Assert.DoesNotContain("750.0000", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeKemasan", "txtKodeKemasan", "TK1")
        Assert.DoesNotContain("POT SALEP", page.Html)
    End Sub

    <Fact>
    Public Sub FormulaAndItsLinesAreAddedChangedAndDeleted()
        Dim page As WebPage = Open(Item & "Formula/Formula.aspx")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtKodeBarang", "")
        Assert.Contains("Kode item formula harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "txtKodeBarang", "txtKodeBarang", "CTM0000002")
        page.PostBack("__EVENTTARGET", "gridFormulaDt$ctl00$lbtnAddNewRow")
        page.PostBack("__EVENTTARGET", "txtFldKdBarang", "txtFldKdBarang", "CTM0000001")
        page.PostBack("txtFldQtyPakai", "2", "FormulaDt_btnAddNewRow", "Simpan Bahan")
        Assert.Contains(">CTM0000001<", page.Html)
        page.PostBack("__EVENTTARGET", "gridFormulaDt$ctl01$_lbtnEdit")
        page.PostBack("txtFldQtyPakai", "3", "FormulaDt_btnAddNewRow", "Simpan Bahan")
        Assert.Contains(">3<", page.Html)
        ClickImage(page, "gridFormulaDt$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">CTM0000001<", page.Html)
    End Sub

    <Fact>
    Public Sub MarkupTableAndItsBandsAreAddedChangedAndDeleted()
        Dim page As WebPage = Open("/Web/secure/master/MarkUp/markup.aspx")
        page.PostBack("__EVENTTARGET", "txtKodeMarkup", "txtKodeMarkup", "TMU")
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNmMarkup", "")
        Assert.Contains("Nama markup harus diisi", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnSave", "txtNmMarkup", "Markup Tes")
        page.PostBack("__EVENTTARGET", "gridMarkUp$ctl00$lbtnAddNewRow")
        page.PostBack("txtFldMinimum", "0", "txtFldMaximum", "50000", "txtFldPersen", "25", "MarkUpdt_btnAddNewRow", "Simpan Baris")
        Assert.Contains(">25<", page.Html)
        page.PostBack("__EVENTTARGET", "gridMarkUp$ctl01$_lbtnEdit")
        page.PostBack("txtFldPersen", "30", "MarkUpdt_btnAddNewRow", "Simpan Baris")
        Assert.Contains(">30<", page.Html)
        ClickImage(page, "gridMarkUp$ctl01$__ibtnDelete")
        Assert.DoesNotContain(">30<", page.Html)
        page.PostBack("__EVENTTARGET", "CSSToolbar$lbtnDelete")
        page.PostBack("__EVENTTARGET", "txtKodeMarkup", "txtKodeMarkup", "TMU")
        Assert.DoesNotContain("MARKUP TES", page.Html)
    End Sub
    <Fact>
    Public Sub EmployeesDependantsAreListed()
        Dim page As WebPage = Open("/Web/secure/Parameter/Masterdata/pegawai/tanggungan.aspx?np=P0001")
        Assert.Contains("SITI AMINAH", page.Html)
        Assert.Contains("BUDI SANTOSO", page.Html)
    End Sub
End Class
