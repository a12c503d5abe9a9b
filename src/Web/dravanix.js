// DRAVANIX: the script functions that the pages register on their controls: code look-ups, the
// confirmations of buttons, row colours and pop-up windows. Every page includes this file after
// <UrlBase>/JSDLGGlobalVar.aspx, whose variables (urlbgudang = '<UrlBase>/search/s002.htm', ...) give
// the address of each search dialog.
//
// A look-up opens its dialog in a window of its own for the field (window name 'dlg' + field id):
//   <dialog>?ctl=<field id>&sv=<search value>[&fn=<search field>][&<context of the browse type>]
// The dialog (search/*.htm) hands this query on to searchresults2.aspx with its browse type. A click on
// a row there calls CloseWindow, which writes the row's code into the field named by ctl in the window
// that opened the dialog, raises the field's change event (the postback of an AutoPostBack box) and
// closes the dialog. In a box with a look-up, F2 opens it for the text typed so far (HookKeyCode).

// Opens url in a window of the given name and size, centred on the screen; scroll, resize and status
// are 'yes' or 'no' (scroll bars and resizing when not given). Returns the window.
function NewWindow(url, name, w, h, scroll, resize, status) {
    var win = window.open(url, name, 'width=' + w + ',height=' + h + ',left=' + Math.round((screen.width - w) / 2) +
        ',top=' + Math.round((screen.height - h) / 2) + ',scrollbars=' + (scroll || 'yes') + ',resizable=' + (resize || 'yes') +
        ',status=' + (status || 'no'));
    if (win) win.focus();
    return win;
}

// A row of the search window was clicked: arr = [code, name]. The code goes into the field of the opener
// named by ctl in this window's address.
function CloseWindow(arr) {
    var ctl = /[?&]ctl=([^&]*)/.exec(location.search), w = window.opener;
    if (ctl && w && !w.closed) {
        var f = w.document.getElementById(decodeURIComponent(ctl[1]));
        if (f) {
            f.value = arr[0];
            var ev = w.document.createEvent('HTMLEvents');
            ev.initEvent('change', true, false);
            f.dispatchEvent(ev);
        }
    }
    window.close();
}

// onkeydown of a code box: F2 opens the dialog at url for the box, searching field fn (the dialog's own
// field when none is given) for value; more is further query text for the browse type ('&kdl=...').
function HookKeyCode(url, value, id, fn, more) {
    var e = window.event;
    if (!e || e.keyCode != 113) return true;
    NewWindow(url + '?ctl=' + id + (fn ? '&fn=' + encodeURIComponent(fn) : '') + '&sv=' + encodeURIComponent(value) + (more || ''), 'dlg' + id, 650, 450);
    return false;
}

// The search list of CommonFunction.JSOpenSearchListWind: url already names the list and the box (ctrlID).
function openWindowForSL(url, id, name, w, h, resize, scroll) {
    NewWindow(url, name + id, w, h, scroll, resize);
}

function openWindowForSLKeyCode(keyCode, url, id, name, w, h, resize, scroll) {
    if (keyCode == 113) openWindowForSL(url, id, name, w, h, resize, scroll);
}

// The look-ups: ShowDialog<what>(id of the box[, context]).
function ShowDialogGudang(id) { NewWindow(urlbgudang + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogGudangAll(id) { NewWindow(urlbgudangall + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogItem(id) { NewWindow(urlbitem + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogItemAll(id) { NewWindow(urlbitemall + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogItemPerLine(id, kdLine) { NewWindow(urlbitemperline + '?ctl=' + id + '&sv=&gp=' + encodeURIComponent(kdLine), 'dlg' + id, 650, 450); }
function ShowDialogBarangEmbalace(id) { NewWindow(urlbbarangembl + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
// Items in stock at a warehouse location; with the item, its stock by expiry date; the substitutes of an item there.
function sDlgBrgByGL(id, kdGudang, kdLokasi) { NewWindow(urlbstokitem + '?ctl=' + id + '&sv=&kdg=' + encodeURIComponent(kdGudang) + '&kdl=' + encodeURIComponent(kdLokasi), 'dlg' + id, 650, 450); }
function sDlgBrgByGLE(id, kdGudang, kdLokasi, kdBarang) { NewWindow(urlbstokitemexp + '?ctl=' + id + '&sv=&kdg=' + encodeURIComponent(kdGudang) + '&kdl=' + encodeURIComponent(kdLokasi) + '&kdb=' + encodeURIComponent(kdBarang), 'dlg' + id, 650, 450); }
function sDlgBrgBySubstitusi(id, kdBarang, kdGudang, kdLokasi) { NewWindow(urlbsubitem + '?ctl=' + id + '&sv=&kdb=' + encodeURIComponent(kdBarang) + '&kdg=' + encodeURIComponent(kdGudang) + '&kdl=' + encodeURIComponent(kdLokasi), 'dlg' + id, 650, 450); }
// The order lines (counters) of a supplier.
function sDlgBrgByKdS(id, kdSupplier) { NewWindow(urlbcounterpsn + '?ctl=' + id + '&sv=&kds=' + encodeURIComponent(kdSupplier), 'dlg' + id, 650, 450); }
function ShowDialogSupplier(id) { NewWindow(urlbsupplier + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierSome(id) { NewWindow(urlbsuppliersome + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierAll(id) { NewWindow(urlbsupplierall + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierSp(id) { NewWindow(urlbsuppliersp + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierProd(id) { NewWindow(urlbsupplierprod + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierRPemb(id) { NewWindow(urlbsupplierrpemb + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierRPembCash(id) { NewWindow(urlbSupplierRPembCash + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSupplierMatrikItem(id, kdBarang) { NewWindow(urlbsuppliermatrikitem + '?ctl=' + id + '&sv=&kds=' + encodeURIComponent(kdBarang), 'dlg' + id, 650, 450); }
// The supplier box of a grid row (the box itself is given): the suppliers of the item, or all PBF and producers.
function _sdSupplierMatriksItem(box, kdBarang) { ShowDialogSupplierMatrikItem(box.id, kdBarang); }
function _sdSupplierropo(box) { ShowDialogSupplierSome(box.id); }
function ShowDialogProdusen(id) { NewWindow(urlbprodusen + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogKontrakProdusen(id, kdProdusen) { NewWindow(urlbkontrak + '?ctl=' + id + '&sv=&kds=' + encodeURIComponent(kdProdusen), 'dlg' + id, 650, 450); }
function ShowDialogPerusahaan(id) { NewWindow(urlbperusahaan + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogInstansi(id) { ShowDialogPerusahaan(id); }
function ShowDialogNoAnggota(id, kdInstansi) { NewWindow(urlbanggotainst + '?ctl=' + id + '&sv=&kdNI=' + encodeURIComponent(kdInstansi), 'dlg' + id, 650, 450); }
function ShowDialogCustomerAll(id) { NewWindow(urlbcustomerall + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogDokter(id) { NewWindow(urlbdokter + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPoliklinik(id) { NewWindow(urlbpoliklinik + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function showDialogPegawai(id) { NewWindow(urlbPegawai + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function showDialogRekamMedis(id) { NewWindow(urlbRekamMedis + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function showDialogUnitBagian(id) { NewWindow(urlbUnitBagian + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function showDialogGroupItem(id) { NewWindow(urlbGroupItem + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogAturan(id) { NewWindow(urlatur + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogSatuan(id) { NewWindow(urlbsatuan + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogMarkUp(id) { NewWindow(urlbMarkup + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogEmbalace(id) { NewWindow(urlbembalace + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogTherapi(id) { NewWindow(urltherapi + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogTherapiDetail(id, kdTherapi) { NewWindow(urltherapidet + '?ctl=' + id + '&sv=&kdl=' + encodeURIComponent(kdTherapi), 'dlg' + id, 650, 450); }
function ShowDialogZatAktif(id) { NewWindow(urlzataktif + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogIndikasi(id) { NewWindow(urlindikasi + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogTransId(id) { NewWindow(urlbtransid + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
// Registrations.
function ShowDialogRegRi(id) { NewWindow(urlbregri + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogRegistrasiRI(id) { ShowDialogRegRi(id); }
function ShowDialogRegRj(id) { NewWindow(urlbregrj + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogRegRd(id) { NewWindow(urlbregrd + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
// Prescriptions and their returns and payments.
function ShowDialogResep(id) { NewWindow(urlbresep + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogResepRI(id, noreg) { NewWindow(urlbresepri + '?ctl=' + id + '&sv=&noreg=' + encodeURIComponent(noreg), 'dlg' + id, 650, 450); }
function ShowDialogResepRInap(id) { NewWindow(urlbreseprinap + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogResepRI_ByTanggal(id, tanggal) { NewWindow(urlbresepritgl + '?ctl=' + id + '&sv=&tgl=' + encodeURIComponent(tanggal), 'dlg' + id, 650, 450); }
function ShowDialogResepRI_PerResep(id, noresep) { NewWindow(urlbreseprirsp + '?ctl=' + id + '&sv=&noresep=' + encodeURIComponent(noresep), 'dlg' + id, 650, 450); }
function ShowDialogResepFM_All(id, noresep) { NewWindow(urlbreseprifmall + '?ctl=' + id + '&sv=&nr=' + encodeURIComponent(noresep), 'dlg' + id, 650, 450); }
function ShowDialogRspBebas(id) { NewWindow(urlbresepbebas + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogRspBebasRetur(id) { NewWindow(urlbresepbebasretur + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogResepBayarBebas(id) { NewWindow(urlbresepbayarbebas + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogBayarBebas(id) { NewWindow(urlbbayarbebas + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogReturRsp(id) { NewWindow(urlbreturrsp + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogReturRspRi(id) { NewWindow(urlbreturrspri + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogReturBebas(id) { NewWindow(urlbreturbebas + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPenjC(id) { NewWindow(urlbpenjualanc + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
// Purchasing, receiving, requests, distribution and stock.
function ShowDialogPermintaanBarang(id) { NewWindow(urlbnominta + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPemesanan(id) { NewWindow(urlbnopesan + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPenerimaan(id) { NewWindow(urlbpenerimaan + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPenerimaanPosting(id, kdSupplier) { NewWindow(urlbpenerimaanposting + '?ctl=' + id + '&sv=&kds=' + encodeURIComponent(kdSupplier), 'dlg' + id, 650, 450); }
function ShowDialogCounterTerima(id, noterima) { NewWindow(urlbcounterterima + '?ctl=' + id + '&sv=&bpb=' + encodeURIComponent(noterima), 'dlg' + id, 650, 450); }
function ShowDialogReturPemb(id) { NewWindow(urlbnoreturpemb + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPembBebas(id) { NewWindow(urlbpembcash + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPembCashPosting(id, kdSupplier) { NewWindow(urlbPembCashPost + '?ctl=' + id + '&sv=&gp=' + encodeURIComponent(kdSupplier), 'dlg' + id, 650, 450); }
function ShowDialogReturPembelianCash(id) { NewWindow(urlbReturPembelianCash + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogKembaliKonsinyasi(id) { NewWindow(urlbkonsinyasiback + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogMintaBarang(id) { NewWindow(urlbmintabarang + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogDistribusi(id) { NewWindow(urlbdistribusi + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }
function ShowDialogPenyesuaian(id) { NewWindow(urlbpenyesuaian + '?ctl=' + id + '&sv=', 'dlg' + id, 650, 450); }

// Confirmations: the buttons post back only when these return true.
function dlgDeleteRecordInGrid() { return confirm('Data akan dihapus. Apakah Anda yakin?'); }
function dlgUnpostData() { return confirm('Posting transaksi ini akan dibatalkan. Apakah Anda yakin?'); }
function konfirmasi() { return confirm('Data akan diproses. Apakah Anda yakin?'); }
function konfirmasif() { return confirm('Faktur yang dipilih akan disalin. Apakah Anda yakin?'); }
function tidPosting() { return confirm('Pesanan yang dipilih akan disalin ke penerimaan. Apakah Anda yakin?'); }

// The add-row button of a prescription: true for the first click only, so that a second click while the
// page is being sent adds no second row.
var checksubmitSent = false;
function checksubmit() {
    if (checksubmitSent) return false;
    checksubmitSent = true;
    return true;
}

// A check box (or link) of a grid row: the row is coloured while it is checked.
function colorRow(el) {
    var box = el.tagName == 'INPUT' ? el : el.getElementsByTagName('input')[0], row = el;
    while (row && row.tagName != 'TR') row = row.parentNode;
    if (!row) return;
    var on = box ? box.checked : row.style.backgroundColor == '';
    row.style.backgroundColor = on ? '#ffd27a' : '';
}

// A received quantity may not exceed what is left of the order (max).
function validasiQty(box, max) {
    if (parseFloat(box.value) > parseFloat(max)) {
        alert('Kuantitas melebihi sisa pesanan (' + max + ').');
        box.value = max;
    }
}
