<%@ Page Language="vb" AutoEventWireup="false" EnableEventValidation="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.MasterItem.masterItem" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Master Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Master Item</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td>Kode Item</td><td><asp:TextBox ID="txtKodeItem" runat="server" AutoPostBack="true" MaxLength="20" />
<asp:LinkButton ID="lbtnKodeItem" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Button ID="btnCreateItemCode" runat="server" Text="Buat Kode" CausesValidation="false" />
<asp:CheckBox ID="chkStatusAktif" runat="server" Text="Aktif" /> <asp:CheckBox ID="chkApproval" runat="server" Text="Approval" />
<asp:CheckBox ID="chkdiskontrans" runat="server" Text="Diskon Transaksi" /> <asp:CheckBox ID="chkFormalium" runat="server" Text="Formularium" /></td></tr>
<tr><td>Nama Item</td><td><asp:TextBox ID="txtNamaItem" runat="server" MaxLength="100" />
<asp:RequiredFieldValidator ID="rfldNamaItem" runat="server" ControlToValidate="txtNamaItem" ErrorMessage="Nama item harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:TextBox ID="txtNamaItem2" runat="server" MaxLength="100" /></td></tr>
<tr><td>Barcode ID</td><td><asp:TextBox ID="txtBarcodeID" runat="server" MaxLength="25" /> User PJ <asp:TextBox ID="txtUserPJ" runat="server" /></td></tr>
<tr><td>Satuan Kecil</td><td><asp:DropDownList ID="ddlSatuanKecil" runat="server" /><asp:Label ID="lblSatuanKecil" runat="server" />
Satuan Besar <asp:DropDownList ID="ddlSatuanBesar" runat="server" /><asp:Label ID="lblSatuanBesar" runat="server" /></td></tr>
<tr><td>Kadar</td><td><asp:TextBox ID="txtKadar" runat="server" /> <asp:DropDownList ID="ddlSatuanKadar" runat="server" /></td></tr>
<tr><td>Potong Stok</td><td><asp:RadioButton ID="rbtnSK" runat="server" GroupName="potong" Text="Satuan Kecil" /> <asp:RadioButton ID="rbtnSP" runat="server" GroupName="potong" Text="Satuan Besar" /></td></tr>
<tr><td>Pakai</td><td><asp:RadioButton ID="rbtnPSK" runat="server" GroupName="pakai" Text="Satuan Kecil" /> <asp:RadioButton ID="rbtnPSP" runat="server" GroupName="pakai" Text="Satuan Besar" /></td></tr>
<tr><td>ROP</td><td><asp:RadioButton ID="rbtnDinamis" runat="server" GroupName="srop" Text="Dinamis" /> <asp:RadioButton ID="rbtnStatis" runat="server" GroupName="srop" Text="Statis" /></td></tr>
<tr><td>Jenis Item</td><td><asp:DropDownList ID="ddlJenisItem" runat="server" /> Laporan DKK <asp:DropDownList ID="ddlLaporanDKK" runat="server" /></td></tr>
<tr><td>Product Account</td><td><asp:DropDownList ID="ddlProductAccount" runat="server" /> <asp:Button ID="btnProductAccount" runat="server" Text="..." CausesValidation="false" /></td></tr>
<tr><td>Group</td><td><asp:DropDownList ID="ddlGroup" runat="server" /> Kelompok <asp:DropDownList ID="ddlKelompok" runat="server" />
Type <asp:DropDownList ID="ddlType" runat="server" /> VEN <asp:DropDownList ID="ddlVEN" runat="server" /></td></tr>
<tr><td>Tender</td><td><asp:DropDownList ID="ddlTender" runat="server" AutoPostBack="true" /> Harga <asp:TextBox ID="txtHargaTender" runat="server" /> Diskon <asp:TextBox ID="txtDiscountTender" runat="server" /></td></tr>
<tr><td>Markup</td><td><asp:TextBox ID="txtMarkupSatuan" runat="server" /> Group <asp:DropDownList ID="ddlMarkupGroup" runat="server" /></td></tr>
<tr><td>HET</td><td><asp:TextBox ID="txtHET" runat="server" /> Diskon <asp:Label ID="txtDiscount" runat="server" /> Diskon Pasien <asp:TextBox ID="txtDiscPasien" runat="server" /></td></tr>
<tr><td>Harga Jual Standar</td><td><asp:TextBox ID="txtHJStandart" runat="server" /> <asp:CheckBox ID="chkPPn" runat="server" Text="PPn" /></td></tr>
<tr><td>Toleransi</td><td>Qty <asp:TextBox ID="txtToleransiQty" runat="server" /> Nilai <asp:TextBox ID="txtToleransiNilai" runat="server" /></td></tr>
<tr><td>Harga</td><td>Sat. Besar <asp:Label ID="lblHargaSatuanBesar" runat="server" /> Sat. Kecil <asp:Label ID="lblHargaSatuanKecil" runat="server" />
+PPn <asp:Label ID="lblHargaSatuanKecilPPn" runat="server" /> Rata-rata <asp:Label ID="lblHargaRata2" runat="server" /> Lama <asp:Label ID="lblHargaLama" runat="server" />
ABC <asp:Label ID="lblABCStatus" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" /><asp:LinkButton ID="lbtnKodeGudang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblNamaGudang" runat="server" /> Lokasi <asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Produsen</td><td><asp:TextBox ID="txtKodeProdusen" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnProdusen" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblNamaProdusen" runat="server" /></td></tr>
<tr><td>PBF 1</td><td><asp:TextBox ID="txtPBF1" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnPBF1" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblPBF1" runat="server" /></td></tr>
<tr><td>PBF 2 (Tender)</td><td><asp:TextBox ID="txtPBF2" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnPBF2" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblPBF2" runat="server" />
<asp:Button ID="btnSupplier" runat="server" Text="Supplier" CausesValidation="false" /></td></tr>
<tr><td>Kelas Terapi</td><td><asp:TextBox ID="txtKodeTherapi" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnTherapi" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:TextBox ID="lblNamaTherapi" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Sub Kelas Terapi</td><td><asp:TextBox ID="txtKodeDtTherapi" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnDtTherapi" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:TextBox ID="lblNamaDtTherapi" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Lead Time</td><td><asp:TextBox ID="txtLeadTime" runat="server" /> Safety Stock <asp:TextBox ID="txtSafetyStock" runat="server" /> Safety Time <asp:TextBox ID="txtSafetyTime" runat="server" />
<asp:CheckBox ID="chkCekExpired" runat="server" Text="Cek Expired" /> <asp:CheckBox ID="chkNonStock" runat="server" Text="Non Stok" /> On Order <asp:Label ID="lblQtyOnOrder" runat="server" /></td></tr>
<tr><td>Hari</td><td>Backward <asp:TextBox ID="txtBackward" runat="server" /> Forward <asp:TextBox ID="txtForward" runat="server" />
<asp:CheckBox ID="chkVoucher" runat="server" Text="Voucher" /> <asp:CheckBox ID="chkDiscountGetVoucher" runat="server" Text="Diskon dapat voucher" /></td></tr>
<tr><td>Label</td><td><asp:DropDownList ID="ddlLabel1" runat="server" /> <asp:DropDownList ID="ddlLabel2" runat="server" /> <asp:DropDownList ID="ddlLabel3" runat="server" /> <asp:DropDownList ID="ddlLabel4" runat="server" /></td></tr>
</table>
<asp:Button ID="btnKonversiSatuan" runat="server" Text="Konversi Satuan" CausesValidation="false" />
<asp:Button ID="btnZatAktif" runat="server" Text="Zat Aktif" CausesValidation="false" />
<asp:Button ID="btnSubstitusi" runat="server" Text="Substitusi" CausesValidation="false" />
<asp:Button ID="btnUbahHarga" runat="server" Text="Ubah Harga" CausesValidation="false" />
<asp:Button ID="btnKontrakPembelian" runat="server" Text="Kontrak Pembelian" CausesValidation="false" />
<asp:Button ID="btnStandardField" runat="server" Text="Standard Field" CausesValidation="false" />
<p><asp:Label ID="lblKodeItem" runat="server" /> <asp:Label ID="lblNamaItem" runat="server" /> <asp:Label ID="lblKodeBarang" runat="server" /> <asp:Label ID="lblNamaBarang" runat="server" /></p>
<h4>Zat Aktif</h4>
<asp:DataGrid ID="dgZatAktif" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Kode Zat Aktif</HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnSelect" runat="server" CommandName="select" CausesValidation="false"><asp:Label ID="_lblKdZatAktif" runat="server" Text='<%# Eval("kdZatAktif") %>' /></asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelZatAktifAddNewRow" runat="server">
Kode <asp:TextBox ID="AddNewRow_txtKodeZatAktif" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnKodeZatAktif" runat="server" CausesValidation="false">...</asp:LinkButton>
Nama <asp:TextBox ID="AddNewRow_txtNamaZatAktif" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeZatAktif" runat="server" ControlToValidate="AddNewRow_txtKodeZatAktif" ErrorMessage="Kode zat aktif harus diisi" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Zat Aktif" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<h4>Indikasi</h4>
<asp:DataGrid ID="dgIndikasi" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow1" runat="server" CommandName="_AddNewRow1" CausesValidation="false">Tambah</asp:LinkButton> Kode Indikasi</HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnSelect1" runat="server" CommandName="select" CausesValidation="false"><asp:Label ID="_lblKdIndikasi" runat="server" Text='<%# Eval("kdIndikasi") %>' /></asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete1" runat="server" CommandName="__delete1" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelIndikasiAddNewRow" runat="server">
Kode <asp:TextBox ID="AddNewRow_txtKodeIndikasi" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnKodeIndikasi" runat="server" CausesValidation="false">...</asp:LinkButton>
Nama <asp:TextBox ID="AddNewRow_txtNamaIndikasi" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeIndikasi" runat="server" ControlToValidate="AddNewRow_txtKodeIndikasi" ErrorMessage="Kode indikasi harus diisi" Display="Dynamic" />
<asp:Button ID="btnAddNewRow1" runat="server" Text="Simpan Indikasi" />
<asp:Button ID="btnDone1" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
