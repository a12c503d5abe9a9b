<%@ Page Language="vb" AutoEventWireup="false" EnableEventValidation="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI.resepri" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="PatientBanner" Src="~/PatientBanner.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Penjualan Resep Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Penjualan Resep Rawat Inap</h3>
<uc:PatientBanner ID="PatientBanner" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td><asp:LinkButton ID="lbtnNoResep" runat="server" Text="No. Resep" CausesValidation="false" /></td><td><asp:TextBox ID="txtNoResep" runat="server" AutoPostBack="true" /></td>
    <td><asp:Label ID="lblNoBuktiResep" runat="server" Text="No. Formulir" /></td><td><asp:TextBox ID="txtNoBuktiResep" runat="server" AutoPostBack="true" /></td>
    <td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" /><asp:RequiredFieldValidator ID="rfvTanggal" runat="server" ControlToValidate="txtTanggal" ErrorMessage="Tanggal harus diisi" Display="Dynamic" /></td>
    <td>Jam</td><td><asp:TextBox ID="txtJam" runat="server" /></td>
    <td>Shift</td><td><asp:TextBox ID="txtShift" runat="server" /><asp:RequiredFieldValidator ID="rfvShift" runat="server" ControlToValidate="txtShift" ErrorMessage="Shift harus diisi" Display="Dynamic" /></td></tr>
<tr><td><asp:Label ID="lblNoBuktiRi" runat="server" Text="No. Bukti Rawat Inap" /></td><td><asp:TextBox ID="txtNoBuktiRi" runat="server" /><asp:TextBox ID="txtNoBuktiMD" runat="server" /></td>
    <td><asp:Label ID="lblNoReg" runat="server" Text="No. Registrasi" /></td><td><asp:TextBox ID="txtNoReg" runat="server" AutoPostBack="true" /><asp:RequiredFieldValidator ID="rfvNoReg" runat="server" ControlToValidate="txtNoReg" ErrorMessage="No. registrasi harus diisi" Display="Dynamic" /></td>
    <td>No. Order</td><td><asp:TextBox ID="txtNoJO" runat="server" ReadOnly="true" /></td>
    <td>Layanan</td><td><asp:TextBox ID="txtKdLayan" runat="server" ReadOnly="true" /></td>
    <td colspan="2"><asp:Panel ID="pnlPMedis" runat="server">Penunjang <asp:DropDownList ID="ddlPMedis" runat="server" /></asp:Panel></td></tr>
<tr><td>Jenis Penjualan</td><td><asp:DropDownList ID="ddlJenisPenjualan" runat="server" /></td>
    <td>Jenis Pasien</td><td><asp:DropDownList ID="ddlJenisPasien" runat="server" AutoPostBack="true" /></td>
    <td>Tipe Penjualan</td><td><asp:DropDownList ID="ddlTipePenjualanResep" runat="server" /></td>
    <td>Masuk Pembayaran</td><td><asp:DropDownList ID="ddlLokPemb" runat="server" /></td>
    <td colspan="2"><asp:CheckBox ID="chkResepTunai" runat="server" Text="Resep Tunai" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnDokter" runat="server" Text="Dokter" CausesValidation="false" /></td><td><asp:TextBox ID="txtKodeDokter" runat="server" AutoPostBack="true" /><asp:RequiredFieldValidator ID="rfvDokter" runat="server" ControlToValidate="txtKodeDokter" ErrorMessage="Dokter harus diisi" Display="Dynamic" /></td>
    <td colspan="2"><asp:TextBox ID="lblNamaDokter" runat="server" ReadOnly="true" /></td>
    <td><asp:LinkButton ID="lbtnKodeGudang" runat="server" Text="Gudang" CausesValidation="false" /></td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" /><asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" /></td>
    <td colspan="2"><asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" /></td>
    <td colspan="2"><asp:CheckBox ID="chkPPn" runat="server" Text="PPn" AutoPostBack="true" /> <asp:CheckBox ID="chkPosting" runat="server" Text="Posting" onclick="return false;" /></td></tr>
</table>
<fieldset><legend>Pasien</legend>
<asp:Label ID="lbtnNamaPasienInfo" runat="server" /><br />
No. RM <asp:Label ID="lblNoRm" runat="server" /> Nama <asp:Label ID="lbtnNamaPasien" runat="server" /> (<asp:Label ID="lblJenisKelamin" runat="server" />)
Tgl. Lahir <asp:Label ID="lbtnTglLahir" runat="server" /> Alamat <asp:Label ID="lbtnAlamat" runat="server" /> Telp. <asp:Label ID="lblTelp" runat="server" /><br />
Ruang <asp:Label ID="lblKdRuang" runat="server" /> <asp:Label ID="lblNmRuang" runat="server" /> TT <asp:Label ID="lblNoTT" runat="server" />
Kelas <asp:Label ID="lblKdKelas" runat="server" /> <asp:Label ID="lblNmKelas" runat="server" /> Jatah <asp:Label ID="lblKdJTKelas" runat="server" />
Kelas Tarif <asp:Label ID="lblKdCharge" runat="server" /> <asp:Label ID="lblNmCharge" runat="server" />
Penjamin <asp:Label ID="lblKdTipeP" runat="server" /> <asp:Label ID="lblNmTipeP" runat="server" /><br />
Alergi <asp:TextBox ID="txtAlergiPasien" runat="server" /> Status <asp:TextBox ID="txtStatusPasien" runat="server" />
Catatan Klinis <asp:TextBox ID="txtCatatanklinis" runat="server" /> Resep <asp:TextBox ID="txtResepPasien" runat="server" />
<asp:Panel ID="pnlInstansi" runat="server">
<asp:LinkButton ID="lbtnKodeInstansi" runat="server" Text="Instansi" CausesValidation="false" /> <asp:TextBox ID="lblKodePerusahaan" runat="server" AutoPostBack="true" />
<asp:TextBox ID="lblPerusahaan" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvInstansi" runat="server" ControlToValidate="lblKodePerusahaan" ErrorMessage="Instansi harus diisi" Display="Dynamic" />
</asp:Panel>
</fieldset>
<asp:Panel ID="pnlposting" runat="server"><b>POSTED</b></asp:Panel>
<p>
<asp:Button ID="btnBayar" runat="server" Text="Pembayaran" CausesValidation="false" />
<asp:Button ID="btnUnposting" runat="server" Text="Batal Posting" CausesValidation="false" />
<asp:Button ID="btnReCalculate" runat="server" Text="Hitung Ulang" CausesValidation="false" />
<asp:Button ID="PrintCetakNotaResep" runat="server" Text="Print Nota Resep" CausesValidation="false" />
<asp:Button ID="btnObatDalamLuar" runat="server" Text="Etiket Obat Dalam/Luar" CausesValidation="false" />
<asp:Button ID="btnCetakSalinanResep" runat="server" Text="Cetak Salinan Resep" CausesValidation="false" />
<asp:Button ID="btnCetakResepDokter" runat="server" Text="Cetak Resep Dokter" CausesValidation="false" />
</p>
<asp:Panel ID="PanelROPAddNewRow" runat="server">
<fieldset><legend>Item</legend>
<asp:TextBox ID="txtCounter" runat="server" Visible="false" />
Lokasi <asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic" />
<asp:CheckBox ID="chkR" runat="server" Text="R/ (baris resep)" AutoPostBack="true" />
<asp:Panel ID="PanelPilihResep" runat="server">
Ikut R/ <asp:DropDownList ID="ddlR" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvResep" runat="server" ControlToValidate="ddlR" ErrorMessage="R/ yang diikuti harus dipilih" Display="Dynamic" />
</asp:Panel>
<asp:LinkButton ID="lbtnKodeBarang" runat="server" Text="Kode Barang" CausesValidation="false" /> <asp:TextBox ID="AddNewRow_txtKodeBarang" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="AddNewRow_txtKodeBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:TextBox ID="AddNewRow_lblNamaBarang" runat="server" ReadOnly="true" />
<asp:CheckBox ID="chkNonStock" runat="server" Text="Non Stock" onclick="return false;" />
<asp:CheckBox ID="chkJamin" runat="server" Text="Dijamin" AutoPostBack="true" /><asp:Label ID="AddNewRow_lbljamin" runat="server" />
<asp:CheckBox ID="chkdiskon" runat="server" Text="Diskon" onclick="return false;" />
<asp:Panel ID="PanelSubsObat" runat="server">
<asp:LinkButton ID="lbtnSubsBarang" runat="server" Text="Substitusi" CausesValidation="false" /> <asp:TextBox ID="AddNewRow_txtSubsBarang" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtSubsBarang" runat="server" ControlToValidate="AddNewRow_txtSubsBarang" ErrorMessage="Barang substitusi harus diisi" Display="Dynamic" />
</asp:Panel>
<br />Kadar <asp:Label ID="lblKadar" runat="server" /> <asp:Label ID="lblKdSatuan" runat="server" /> <asp:Label ID="lblSatuanKc" runat="server" /> Potong <asp:Label ID="lblPotong" runat="server" /> <asp:Label ID="lblLabel" runat="server" />
<br /><asp:RadioButton ID="AddNewRow_rbtnSatuan" runat="server" GroupName="tipe" Text="Satuan" AutoPostBack="true" />
<asp:RadioButton ID="AddNewRow_rbtnKadar" runat="server" GroupName="tipe" Text="Kadar" AutoPostBack="true" />
Jumlah <asp:TextBox ID="AddNewRow_txtJumlahObat" runat="server" AutoPostBack="true" />
<asp:CompareValidator ID="cvJumlahObat" runat="server" ControlToValidate="AddNewRow_txtJumlahObat" ErrorMessage="Jumlah obat harus lebih dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:TextBox ID="AddNewRow_Satuan" runat="server" ReadOnly="true" /><asp:TextBox ID="AddNewRow_Satuan_code" runat="server" ReadOnly="true" Columns="5" />
Jumlah R/ <asp:TextBox ID="AddNewRow_txtJumlahR" runat="server" AutoPostBack="true" /><asp:Label ID="lblErrorJmlR" runat="server" ForeColor="Red" />
<asp:Panel ID="pnlJmlKemasR" runat="server">
<asp:Label ID="lbtnKodeKemasanR" runat="server" Text="Kemasan R/" /> <asp:DropDownList ID="AddNewRow_ddlKodeKemasanR" runat="server" AutoPostBack="true" />
<asp:Label ID="AddNewRow_lblNamaKemasanR" runat="server" /> <asp:Label ID="AddNewRow_lblHargaKemasanR" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlJmlKemasO" runat="server">
<asp:Label ID="lbtnKodeKemasanO" runat="server" Text="Kemasan" /> <asp:TextBox ID="AddNewRow_txtJumlahO" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="AddNewRow_ddlKodeKemasanO" runat="server" AutoPostBack="true" />
<asp:Label ID="AddNewRow_lblNamaKemasanO" runat="server" /> <asp:Label ID="AddNewRow_lblHargaKemasanO" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlUangR" runat="server">
Uang R/ <asp:DropDownList ID="AddNewRow_ddlUangR" runat="server" /> <asp:Label ID="AddNewRow_lblUangR" runat="server" />
</asp:Panel>
Hasil <asp:TextBox ID="AddNewRow_Hasil" runat="server" ReadOnly="true" /> Stok <asp:Label ID="AddNewRow_QtyStock" runat="server" />
Ditagih <asp:TextBox ID="AddNewRow_txtQtyDitagih" runat="server" AutoPostBack="true" />
Expired <asp:TextBox ID="AddNewRow_TglExpired" runat="server" />
<br />Harga <asp:TextBox ID="AddNewRow_txtHarga" runat="server" AutoPostBack="true" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="AddNewRow_txtHarga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
Selisih <asp:TextBox ID="AddNewRow_txtSelisih" runat="server" AutoPostBack="true" />
Diskon % <asp:TextBox ID="AddNewRow_txtDiskon" runat="server" AutoPostBack="true" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="AddNewRow_txtDiskon" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="AddNewRow_txtDiskon" ErrorMessage="Diskon antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CheckBox ID="AddNewRow_chkCito" runat="server" Text="Cito" AutoPostBack="true" />
Total <asp:TextBox ID="AddNewRow_txtTotal" runat="server" ReadOnly="true" />
<br />HPR <asp:TextBox ID="AddNewRow_txtHpr" runat="server" ReadOnly="true" /> Harga Dasar <asp:TextBox ID="AddNewRow_txtHargaDsr" runat="server" ReadOnly="true" />
Mark Up <asp:TextBox ID="AddNewRow_txtMarkUp" runat="server" ReadOnly="true" /> Coverage <asp:TextBox ID="AddNewRow_txtCoverage" runat="server" ReadOnly="true" />
<br /><asp:LinkButton ID="lbtnAturanPakai" runat="server" Text="Aturan Pakai" CausesValidation="false" /> <asp:TextBox ID="AddNewRow_txtAturanPakai" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvAturanPakai" runat="server" ControlToValidate="AddNewRow_txtAturanPakai" ErrorMessage="Aturan pakai harus diisi" Display="Dynamic" />
<asp:TextBox ID="AddNewRow_lblAturanPakai" runat="server" ReadOnly="true" /> Aturan lain <asp:TextBox ID="AddNewRow_txtAturanPakaiLain" runat="server" />
<asp:CheckBox ID="chkObatDalam" runat="server" Text="Obat Dalam" />
<asp:Label ID="lblError" runat="server" ForeColor="Red" />
<br /><asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Item" /> <asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</fieldset>
</asp:Panel>
<asp:DataGrid ID="gridResep" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRow" runat="server" CommandName="_AddNewRow" Text="Tambah" /></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" Text="Ubah" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" AlternateText="Hapus" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# Eval("kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama" SortExpression="nmdesc1"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="R/"><ItemTemplate><asp:CheckBox ID="_chkResep" runat="server" onclick="return false;" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("jenis")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah"><ItemTemplate><asp:Label ID="_lblQtySatuan" runat="server" Text='<%# Eval("qtysatuan") %>' /> <asp:Label ID="_lblSatuanObat" runat="server" Text='<%# Eval("satobat") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jml R/"><ItemTemplate><asp:Label ID="_lblQtyResep" runat="server" Text='<%# Eval("qtyresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Hasil"><ItemTemplate><asp:Label ID="_lblHasil" runat="server" Text='<%# Eval("hasil") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Ditagih"><ItemTemplate><asp:Label ID="_lblQtyDitagih" runat="server" Text='<%# Eval("qtyditagih") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("hargajual", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Selisih"><ItemTemplate><asp:Label ID="_lblSelisih" runat="server" Text='<%# Eval("selisih", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon %"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# Eval("diskonpc", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kemasan R/"><ItemTemplate><asp:Label ID="_lblKodeKemasanR" runat="server" Text='<%# Eval("kemas") %>' /> <asp:Label ID="_lblEmbalaceR" runat="server" Text='<%# Eval("embalace", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kemasan"><ItemTemplate><asp:Label ID="_lblQtyKemasO" runat="server" Text='<%# Eval("qtykemasO") %>' /> <asp:Label ID="_lblKodeKemasanO" runat="server" Text='<%# Eval("kemasO") %>' /> <asp:Label ID="_lblEmbalaceO" runat="server" Text='<%# Eval("embalaceO", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Aturan"><ItemTemplate><asp:Label ID="_lblAturan" runat="server" Text='<%# Eval("aturan") %>' /> <asp:Label ID="_lblAturanLain" runat="server" Text='<%# Eval("aturanPakaiLain") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# Eval("subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn Visible="false"><ItemTemplate>
<asp:Label ID="_lblCounter" runat="server" Text='<%# Eval("counter") %>' />
<asp:Label ID="_lblLokasi" runat="server" Text='<%# Eval("kdlokasi") %>' />
<asp:Label ID="_lblTipe" runat="server" Text='<%# Eval("tipe") %>' />
<asp:Label ID="_lblExpired" runat="server" Text='<%# Eval("expired", "{0:dd-MM-yyyy}") %>' />
<asp:Label ID="_lblIkutObat" runat="server" Text='<%# Eval("ikutobat") %>' />
<asp:Label ID="_lblKdUangR" runat="server" Text='<%# Eval("kduangr") %>' />
<asp:Label ID="_lblHpr" runat="server" Text='<%# Eval("hpr", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblHargaDsr" runat="server" Text='<%# Eval("hargadsr", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblMarkUp" runat="server" Text='<%# Eval("markup", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblCoverage" runat="server" Text='<%# Eval("coverage", "{0:#,##0.00}") %>' />
<asp:CheckBox ID="_chkJamin" runat="server" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("jamin")) %>' />
<asp:CheckBox ID="_chkKurang" runat="server" />
<asp:CheckBox ID="_chkObatDalam" runat="server" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("obatdalam")) %>' />
</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="txtRecCount" runat="server" />
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server" Text="Total" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td>
    <td><asp:Label ID="lblJudulTotalSelisih" runat="server" Text="Total Selisih" /></td><td><asp:TextBox ID="lblTotalSelisih" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon %</td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" /></td><td>Diskon Rp</td><td><asp:TextBox ID="txtHdDiskonRp" runat="server" /></td></tr>
<tr><td>PPn <asp:Label ID="lblKetPPn" runat="server" /> %</td><td><asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" /></td>
    <td>Total + PPn</td><td><asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" /></td></tr>
</table>
<fieldset><legend>Cetak</legend>
<asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="ctkNotaResep" Selected="True">Nota Resep</asp:ListItem>
<asp:ListItem Value="ctkSalinanResep">Salinan Resep</asp:ListItem>
<asp:ListItem Value="ctkResep">Resep</asp:ListItem>
<asp:ListItem Value="ctkObatDalam">Obat Dalam</asp:ListItem>
<asp:ListItem Value="ctkObatLuar">Obat Luar</asp:ListItem>
</asp:RadioButtonList>
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
<br />Etiket <asp:RadioButtonList ID="rdbEtiket" runat="server" RepeatDirection="Horizontal" />
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrintEtiket" runat="server" AlternateText="Cetak Etiket" CausesValidation="false" />
</fieldset>
</form>
</body>
</html>
