#Region " Imports "

Imports System.Web

#End Region

Namespace Web
''' <summary>
''' Page whose whole response is script: on every request it writes one global var per lookup
''' dialog, each holding that dialog's address under the site base address. Screens read these
''' names, so renaming or removing a var changes what their script finds.
''' </summary>
Public Class JSDLGGlobalVar
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region " Page Event "

    ''' <summary>
    ''' Controls render in the order they are added, so the declarations come out in this list's
    ''' order from top to bottom. That order matters where a name is declared twice, because the
    ''' later assignment is the one the script keeps. A new entry needs a name not already used in
    ''' this list, or one of the two values silently replaces the other.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Each entry is written as var name='<UrlBase>/search/<page>.htm'; //note followed by a
        ' newline. With a base of "/app", this line gives var urlbsubitem='/app/search/s089.htm';.
        ' LiteralControl writes its text unencoded, so a single quote or line break in the base
        ' would break the string literal. A base ending in a slash gives a doubled slash before
        ' search.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsubitem='" & PageBase.UrlBase & "/search/s089.htm'; //Item By substitusi obat" & Environment.NewLine))
        ' The text after // is written into the script as a line comment, and Environment.NewLine
        ' is what ends it. Without the newline, the next var declaration would land inside that
        ' comment and never run. With a base of "/app", this line yields var
        ' urlbprodusen='/app/search/s_produsen.htm';.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbprodusen='" & PageBase.UrlBase & "/search/s_produsen.htm'; //Produsen" & Environment.NewLine))
        ' A var name does not have to match its dialog's file name: urlbkontrak points at
        ' s_kontrakprodusen.htm, so to find the var for a given dialog file, search for the file
        ' name rather than guessing the var.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbkontrak='" & PageBase.UrlBase & "/search/s_kontrakprodusen.htm'; //Kontrak Produsen" & Environment.NewLine))
        ' Numbered dialog files start here at s001.htm and mostly rise by one per line. The list
        ' is not strictly in number order, though: s089.htm sits at the top and s_ files are mixed
        ' in, so an entry's number does not tell you where it is.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbstlok='" & PageBase.UrlBase & "/search/s001.htm'; //status lokasi" & Environment.NewLine))
        ' urlbgudang and the later urlbgudangall are separate names, holding s002.htm and
        ' s032.htm. Related dialogs are kept apart by giving them different suffixes, not by their
        ' position in the list.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbgudang='" & PageBase.UrlBase & "/search/s002.htm'; //gudang" & Environment.NewLine))
        ' Every entry reads PageBase.UrlBase again as it is built, and all of these controls are
        ' added on every request, so the script always reflects the base at render time. urlbitem
        ' is also the start of urlbitemall and urlbitemperline, but script matches whole
        ' identifiers, so they never collide.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbitem='" & PageBase.UrlBase & "/search/s003.htm'; //inventory item" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlblnitm='" & PageBase.UrlBase & "/search/s004.htm'; //line item" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnopesan='" & PageBase.UrlBase & "/search/s005.htm'; //no pesanan (po)" & Environment.NewLine))
        ' urlbsupplier is the first of several supplier-related vars (s006, s030, s031, s034,
        ' s035, s036, s041, s042 and s080). Each has its own name, so changing one address leaves
        ' the others untouched.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsupplier='" & PageBase.UrlBase & "/search/s006.htm'; //supplier" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsatuan='" & PageBase.UrlBase & "/search/s007.htm'; //satuan" & Environment.NewLine))
        ' urlbMarkup has a capital M, unlike urlbmarkupkelas and urlbmarkupruang further down.
        ' Script names are case-sensitive, so a reference to urlbmarkup in lower case would find
        ' no such var.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbMarkup='" & PageBase.UrlBase & "/search/s008.htm'; //Mark Up" & Environment.NewLine))
        ' urlbpenerimaan, urlbpenerimaanposting and urlbpenerimaanupdate share a stem but are
        ' three distinct vars, holding s009.htm, s018.htm and s059.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenerimaan='" & PageBase.UrlBase & "/search/s009.htm'; //Penerimaan" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpesanan='" & PageBase.UrlBase & "/search/s010.htm'; //Pesanan" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbcounterpsn='" & PageBase.UrlBase & "/search/s011.htm'; //Counter Pesanan" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresep='" & PageBase.UrlBase & "/search/s012.htm'; //Resep" & Environment.NewLine))
        ' All of the note text after // goes into the script as a line comment and stops at the
        ' newline, so none of it becomes part of the value of urlbregistrasi.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbregistrasi='" & PageBase.UrlBase & "/search/s013.htm'; //RegistrasiFormat(cal.selectedDate, commonFunction.FORMAT_DATE)" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbdokter='" & PageBase.UrlBase & "/search/s014.htm'; //Dokter" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbdistribusi='" & PageBase.UrlBase & "/search/s015.htm'; //Nomor Distribusi" & Environment.NewLine))
        ' urlbnoreturpemb, urlbnoreturbysup and urlbnoreturbysupforcn are separate vars (s016,
        ' s029 and s088), so a screen gets whichever of the three it names exactly.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnoreturpemb='" & PageBase.UrlBase & "/search/s016.htm'; //Nomor Retur Pembelian" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbcounterterima='" & PageBase.UrlBase & "/search/s017.htm'; //Counter Penerimaan Barang" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenerimaanposting='" & PageBase.UrlBase & "/search/s018.htm'; //Penerimaan Setelah Posting" & Environment.NewLine))
        ' urlbstockopname keeps s019.htm. The later urlbstockopnameNew is a different identifier,
        ' so it adds a second address instead of replacing this one.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbstockopname='" & PageBase.UrlBase & "/search/s019.htm'; //Stock Opname" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenyesuaian='" & PageBase.UrlBase & "/search/s020.htm'; //Penyesuaian" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnotacredit='" & PageBase.UrlBase & "/search/s021.htm'; //Nota Credit" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbproduksi='" & PageBase.UrlBase & "/search/s022.htm'; //Nomor Produksi" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbvoucherfaktur='" & PageBase.UrlBase & "/search/s023.htm'; //Nomor Voucher Faktur" & Environment.NewLine))
        ' urlbstokitem (s024.htm) and urlbstokitemexp (s063.htm) differ only by a suffix, and both
        ' stay defined.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbstokitem='" & PageBase.UrlBase & "/search/s024.htm'; //Item By Gudang and Supplier" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbperusahaan='" & PageBase.UrlBase & "/search/s025.htm'; //Perusahaan" & Environment.NewLine))
        ' urlbpembcash differs from the later urlbPembCashPost both by its suffix and by case, so
        ' neither overwrites the other.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpembcash='" & PageBase.UrlBase & "/search/s026.htm'; //Pembelian Cash" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreturrsp='" & PageBase.UrlBase & "/search/s027.htm'; //Retur Resep" & Environment.NewLine))
        ' urlbayarhutang has only one b after url, so it is a different identifier from
        ' urlbbayarbebas, and the double declaration of that name does not affect it.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbayarhutang='" & PageBase.UrlBase & "/search/s028.htm'; //Pembayaran Hutang" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnoreturbysup='" & PageBase.UrlBase & "/search/s029.htm'; //Nomor Retur Pembelian By Supplier" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsuppliersome='" & PageBase.UrlBase & "/search/s030.htm'; //Supplier PBF & Produsen" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsuppliersp='" & PageBase.UrlBase & "/search/s031.htm'; //Supplier yang ada di PO" & Environment.NewLine))
        ' From here to urlbsupplierall, names end in all and point at their own files, separate
        ' from the plain urlbgudang, urlbitem and urlbsupplier values above.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbgudangall='" & PageBase.UrlBase & "/search/s032.htm'; //utk master gudang" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbitemall='" & PageBase.UrlBase & "/search/s033.htm'; //utk master inventory item" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsupplierall='" & PageBase.UrlBase & "/search/s034.htm'; //utk master supplier" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsupplierpbf='" & PageBase.UrlBase & "/search/s035.htm'; //Supplier PBF" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsupplierprod='" & PageBase.UrlBase & "/search/s036.htm'; //Supplier Produsen" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbformula='" & PageBase.UrlBase & "/search/s037.htm'; //Formula" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbembalace='" & PageBase.UrlBase & "/search/s038.htm'; //Embalace" & Environment.NewLine))
        ' urlbresepbebas shares its stem with urlbresepbebasunpost, urlbresepbebasretur and
        ' urlbresepbebaspost (s056, s060 and s085). Each suffix keeps its own value.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepbebas='" & PageBase.UrlBase & "/search/s039.htm'; //Resep Bebas" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbbarangembl='" & PageBase.UrlBase & "/search/s040.htm'; //Barang Jenis Embalace" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsuppliercnote='" & PageBase.UrlBase & "/search/s041.htm'; //Supplier Untuk Credit Note" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsupplierrpemb='" & PageBase.UrlBase & "/search/s042.htm'; //Supplier Untuk Retur Pemb" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpemakaianbrg='" & PageBase.UrlBase & "/search/s043.htm'; //Pemakaian Barang" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbdspurchase='" & PageBase.UrlBase & "/search/s044.htm'; //Distribusi Purchasing" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbgantiretur='" & PageBase.UrlBase & "/search/s045.htm'; //Penggantian Barang Retur" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbitemreturbynoretur='" & PageBase.UrlBase & "/search/s046.htm'; //Item Retur Per No Retur" & Environment.NewLine))
        ' urlbmarkupkelas and urlbmarkupruang (s047 and s064) are all lower case, so they sit
        ' beside the capitalised urlbMarkup without any clash.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbmarkupkelas='" & PageBase.UrlBase & "/search/s047.htm'; //Master MarkUp per Kelas" & Environment.NewLine))
        ' urlbresepri is also the start of urlbresepriall, urlbresepritgl and urlbreseprirsp
        ' further down. Whole-identifier matching keeps all four apart: this one holds s048.htm
        ' and the others hold s_ files.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepri='" & PageBase.UrlBase & "/search/s048.htm'; //Master MarkUp per Kelas" & Environment.NewLine))
        ' With a base of "/app", this gives var urlbresepfm='/app/search/s_noresepfm.htm';. The
        ' numbered files pick up again with s049.htm on the next line.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepfm='" & PageBase.UrlBase & "/search/s_noresepfm.htm'; //Nomor Resep Farmasi" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepodc='" & PageBase.UrlBase & "/search/s049.htm'; //Resep One Day Care" & Environment.NewLine))
        ' urlbreturrspri and urlbreturrspodc follow the same naming as urlbreturrsp above.
        ' urlbreturrsprd, pointing at s_returrd.htm, joins them later.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreturrspri='" & PageBase.UrlBase & "/search/s050.htm'; //Retur Resep Rawat Inap" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreturrspodc='" & PageBase.UrlBase & "/search/s051.htm'; //Retur Resep One Day Care" & Environment.NewLine))
        ' Despite the shared start, urlbreseprinap (s052.htm) is not the same identifier as
        ' urlbresepri (s048.htm), so both values are kept.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprinap='" & PageBase.UrlBase & "/search/s052.htm'; //Resep Rawat Inap" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbtrkonsinyasi='" & PageBase.UrlBase & "/search/s053.htm'; //Penerimaan Konsinyasi" & Environment.NewLine))
        ' urlbtrkonsinyasi, urlbkonsinyasiback and urlbtfkonsinyasi are each declared once, so
        ' where they sit in the list has no effect on their values.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbkonsinyasiback='" & PageBase.UrlBase & "/search/s054.htm'; //Pengembalian Konsinyasi" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbtfkonsinyasi='" & PageBase.UrlBase & "/search/s055.htm'; //Tukar Faktur Konsinyasi" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepbebasunpost='" & PageBase.UrlBase & "/search/s056.htm'; //Resep Bebas Belum Posting" & Environment.NewLine))
        ' urlbbayarbebas is declared again further down with s_byrbebas.htm. That later assignment
        ' replaces this one, so s057.htm is not the value screens read unless the later
        ' declaration is removed or moved above this one.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbbayarbebas='" & PageBase.UrlBase & "/search/s057.htm'; //Pembayaran Resep Bebas" & Environment.NewLine))
        ' urlbreturbebas appears only once, so it keeps s058.htm wherever it is placed. Order
        ' matters only for names that are declared more than once.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreturbebas='" & PageBase.UrlBase & "/search/s058.htm'; //Retur Resep Bebas" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenerimaanupdate='" & PageBase.UrlBase & "/search/s059.htm'; //Penerimaan" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepbebasretur='" & PageBase.UrlBase & "/search/s060.htm'; //Resep Bebas" & Environment.NewLine))
        ' urlatur and the names after it, up to urlindikasi, start with url and no b. Code that
        ' expects the urlb prefix for these dialogs would refer to a var that does not exist.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlatur='" & PageBase.UrlBase & "/search/s061.htm'; //Master Aturan " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlpermintaanpg='" & PageBase.UrlBase & "/search/s062.htm'; //Permintaan per Gudang" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbstokitemexp='" & PageBase.UrlBase & "/search/s063.htm'; //Item By Gudang ,Lokasi And Expired" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbmarkupruang='" & PageBase.UrlBase & "/search/s064.htm'; //Master MarkUp per Ruang" & Environment.NewLine))
        ' urltherapi and urltherapidet (s065 and s066) are distinct names, and urlkelompok on the
        ' line after holds its own address.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urltherapi='" & PageBase.UrlBase & "/search/s065.htm'; //Therapi" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urltherapidet='" & PageBase.UrlBase & "/search/s066.htm'; //Therapi Detail" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlkelompok='" & PageBase.UrlBase & "/search/s067.htm'; //Kelompok Therapi " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlzataktif='" & PageBase.UrlBase & "/search/s068.htm'; //Master Zat Aktif" & Environment.NewLine))
        ' urldrgint, urlsdeff and urlmsr are each declared only once. The spaces before the
        ' newline in their notes fall inside the script comment and do not change any value.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urldrgint='" & PageBase.UrlBase & "/search/s069.htm'; //Master Drug Interaction " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlsdeff='" & PageBase.UrlBase & "/search/s070.htm'; //Master Side Effect " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlmsr='" & PageBase.UrlBase & "/search/s071.htm'; //Master Measure To Take " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlindikasi='" & PageBase.UrlBase & "/search/s072.htm'; //Indikasi " & Environment.NewLine))
        ' urlbcustomerall is one of two customer vars; urlbcustomerrpenjc further down holds
        ' s082.htm separately.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbcustomerall='" & PageBase.UrlBase & "/search/s073.htm'; //Customer " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnominta='" & PageBase.UrlBase & "/search/s074.htm'; //Permintaan Pembelian " & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpoliklinik='" & PageBase.UrlBase & "/search/s075.htm'; //Poliklinik " & Environment.NewLine))
        ' urlbpenjualanc and urlbpenjualancbycustomer carry the same note text, but they are
        ' distinct vars holding s076.htm and s078.htm. The note plays no part in which value a
        ' screen gets.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenjualanc='" & PageBase.UrlBase & "/search/s076.htm'; //Penjualan ke Rumah Sakit" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpembayaranpenjualanc='" & PageBase.UrlBase & "/search/s077.htm'; //Pembayaran Penjualan ke Rumah Sakit" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenjualancbycustomer='" & PageBase.UrlBase & "/search/s078.htm'; //Penjualan ke Rumah Sakit" & Environment.NewLine))
        ' urlbbank is declared once and has nothing after the .htm inside the quotes, so its value
        ' is just the base followed by /search/s079.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbbank='" & PageBase.UrlBase & "/search/s079.htm'; //master bank" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbsuppliermatrikitem='" & PageBase.UrlBase & "/search/s080.htm'; //Supplier Berdasarkan Matriks Item" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnoreturpenjc='" & PageBase.UrlBase & "/search/s081.htm'; //Nomor Retur Penjualan BP" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbcustomerrpenjc='" & PageBase.UrlBase & "/search/s082.htm'; //Customer Untuk Retur Penjualan BP" & Environment.NewLine))
        ' urlbpenjcposting and urlbcounterpenjc, on the next line but one, are both separate from
        ' urlbpenjualanc, because matching is on the whole name.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbpenjcposting='" & PageBase.UrlBase & "/search/s083.htm'; //Penjualan BP Setelah Posting" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbcounterpenjc='" & PageBase.UrlBase & "/search/s084.htm'; //Counter Penjualan BP" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepbebaspost='" & PageBase.UrlBase & "/search/s085.htm'; //Resep Bebas Belum Posting" & Environment.NewLine))
        ' urlbregri is declared again further down with s_regRi.htm, which replaces this s086.htm
        ' value once the whole script has run.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbregri='" & PageBase.UrlBase & "/search/s086.htm'; //Registrasi RI" & Environment.NewLine))
        ' urlbtransid appears only once, so its s087.htm value does not depend on where the line
        ' sits.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbtransid='" & PageBase.UrlBase & "/search/s087.htm'; //Transaksi ID" & Environment.NewLine))
        ' This is the last numbered dialog in the list. The entries after it use named files such
        ' as s_byrbebas.htm, while s089.htm appears at the very top instead.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbnoreturbysupforcn='" & PageBase.UrlBase & "/search/s088.htm'; //Nomor Retur Pembelian By Supplier" & Environment.NewLine))

        ' This is the second declaration of urlbbayarbebas. Redeclaring a var in script raises no
        ' error, and because this one comes later it wins, so screens get s_byrbebas.htm. Moving
        ' it above the earlier declaration would switch them back to s057.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbbayarbebas='" & PageBase.UrlBase & "/search/s_byrbebas.htm'; //Pembayaran Bebas" & Environment.NewLine))
        ' urlbresepbayarbebas is a separate identifier from urlbbayarbebas, so it takes no part in
        ' that override and keeps s_rspbyrbebas.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepbayarbebas='" & PageBase.UrlBase & "/search/s_rspbyrbebas.htm'; //Resep Pembayaran Bebas" & Environment.NewLine))
        ' This is the second declaration of urlbregri. For the same reason, it replaces s086.htm
        ' with s_regRi.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbregri='" & PageBase.UrlBase & "/search/s_regRi.htm'; //registrasi RI" & Environment.NewLine))
        ' urlbregrj and urlbregrd are each declared only once, so unlike urlbregri their values do
        ' not depend on ordering.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbregrj='" & PageBase.UrlBase & "/search/s_regRj.htm'; //registrasi RJ" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbregrd='" & PageBase.UrlBase & "/search/s_regRd.htm'; //registrasi RD" & Environment.NewLine))
        ' urlbreseprd and urlbreturrsprd point at s_reseprd.htm and s_returrd.htm.
        ' urlbreseprdByNobukti, added later, is a third name and does not replace either one.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprd='" & PageBase.UrlBase & "/search/s_reseprd.htm'; //Resep" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreturrsprd='" & PageBase.UrlBase & "/search/s_returrd.htm'; //Resep" & Environment.NewLine))
        ' urlbmintabarang is a different name from urlpermintaanpg above, so the two addresses
        ' exist side by side.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbmintabarang='" & PageBase.UrlBase & "/search/s_mintabarang.htm'; //Permintaan Barang" & Environment.NewLine))
        ' urlbitemperline holds s_itemperline.htm, separate from urlbitem's s003.htm, even though
        ' one name starts with the other.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbitemperline='" & PageBase.UrlBase & "/search/s_itemperline.htm'; //Item Per Line" & Environment.NewLine))
        ' urlbreseprifm and the later urlbreseprifmall (s_reseprifm.htm and s_reseprifmall.htm)
        ' are both kept, since their names differ.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprifm='" & PageBase.UrlBase & "/search/s_reseprifm.htm'; //Resep RI FM" & Environment.NewLine))


        ' Names from here on mix upper and lower case, for example urlbPegawai and urlbUnitBagian.
        ' Script names are case-sensitive, so any reader must use exactly this spelling.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbPegawai='" & PageBase.UrlBase & "/search/SPEG.htm'; //pegawai" & Environment.NewLine))
        ' The file part of each address is written out exactly as given here, capitals included,
        ' as in UnitBagian.htm and GroupItem.htm. Nothing in this method changes its case.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbUnitBagian='" & PageBase.UrlBase & "/search/UnitBagian.htm'; //UnitBagian" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbGroupItem='" & PageBase.UrlBase & "/search/GroupItem.htm'; //GroupItem" & Environment.NewLine))
        ' Because of the New suffix with a capital N, this var sits beside urlbstockopname
        ' (s019.htm) and does not replace it.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbstockopnameNew='" & PageBase.UrlBase & "/search/s_stockOpnameNew.htm'; //Stock Opname" & Environment.NewLine))
        ' With a base of "/app", this gives var
        ' urlbitemkoreksi='/app/search/s_KodeItemKoreksi.htm';, with the capitals in the file name
        ' passed through as written.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbitemkoreksi='" & PageBase.UrlBase & "/search/s_KodeItemKoreksi.htm'; //Item Koreksi By NoBukti and NoPage" & Environment.NewLine))

        ' urlbresepriall, urlbresepritgl and urlbreseprirsp each hold their own s_ file and leave
        ' urlbresepri (s048.htm) unchanged.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepriall='" & PageBase.UrlBase & "/search/s_resepriall.htm'; //Resep RI All" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbresepritgl='" & PageBase.UrlBase & "/search/s_resepritgl.htm'; //Resep RI per Tanggal" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprirsp='" & PageBase.UrlBase & "/search/s_reseprirsp.htm'; //Resep RI per Resep" & Environment.NewLine))
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprifmall='" & PageBase.UrlBase & "/search/s_reseprifmall.htm'; //Resep RI FM" & Environment.NewLine))


        ' urlbreseprj completes the set with urlbreseprd and urlbresepri, each pointing at its own
        ' dialog file.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprj='" & PageBase.UrlBase & "/search/s_reseprj.htm'; //Resep rj FM" & Environment.NewLine))
        ' The capital B in urlbreseprdByNobukti has to be matched exactly by any script that reads
        ' it; urlbreseprdbynobukti would find no var.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbreseprdByNobukti='" & PageBase.UrlBase & "/search/s_ResepRDByNobukti.htm'; //Resep rd FM By Nobukti" & Environment.NewLine))
        ' urlbRekamMedis begins with a capital R after urlb, so only that exact spelling finds
        ' SRM.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbRekamMedis='" & PageBase.UrlBase & "/search/SRM.htm'; //Nomor Rekam Medis Pasien" & Environment.NewLine))
        ' urlbReturPembelianCash and urlbSupplierRPembCash are mixed case. The earlier
        ' urlbsupplierrpemb is all lower case and a different var with its own address (s042.htm).
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbReturPembelianCash='" & PageBase.UrlBase & "/search/s_returPembCash.htm'; //retur pembelian cash" & Environment.NewLine))

        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbSupplierRPembCash='" & PageBase.UrlBase & "/search/s_suppRPembCash.htm'; //supplier retur pembelian cash" & Environment.NewLine))
        ' urlbPembCashPost is distinct from urlbpembcash (s026.htm) and points at
        ' s_pembCashPost.htm.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbPembCashPost='" & PageBase.UrlBase & "/search/s_pembCashPost.htm'; //pembelian cash posting" & Environment.NewLine))

        ' This is the final declaration. There is no space between its semicolon and //, which the
        ' script accepts. Its newline closes the last line comment, so anything written after this
        ' output starts on a fresh line.
        Me.Controls.Add(New System.Web.UI.LiteralControl("var urlbanggotainst='" & PageBase.UrlBase & "/search/s_anggotainst.htm';//Anggota Instansi" & Environment.NewLine))
    End Sub

    ''' <summary>
    ''' Runs before Page_Load. InitializeComponent has an empty body, so this adds nothing to the
    ''' output.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

#End Region

End Class

End Namespace
