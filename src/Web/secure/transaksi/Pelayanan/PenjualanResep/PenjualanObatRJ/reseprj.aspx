<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ.reseprj" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="PatientBanner" Src="~/PatientBanner.ascx" %>
<%@ Register TagPrefix="uc" TagName="gridResep" Src="~/gridResep.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Penjualan Resep Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<uc:PatientBanner ID="PatientBanner" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td><asp:LinkButton ID="lbtnNoResep" runat="server" CausesValidation="false">No. Resep</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoResep" runat="server" AutoPostBack="true" /></td>
<td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" />
<asp:RequiredFieldValidator ID="rfvTanggal" runat="server" ControlToValidate="txtTanggal" ErrorMessage="Tanggal harus diisi" Display="Dynamic" />
<asp:TextBox ID="txtJam" runat="server" /></td>
<td>Shift</td><td><asp:TextBox ID="txtShift" runat="server" />
<asp:RequiredFieldValidator ID="rfvShift" runat="server" ControlToValidate="txtShift" ErrorMessage="Shift harus diisi" Display="Dynamic" /></td></tr>
<tr><td><asp:Label ID="lblNoReg" runat="server">No. Registrasi</asp:Label></td>
<td><asp:TextBox ID="txtNoReg" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvNoReg" runat="server" ControlToValidate="txtNoReg" ErrorMessage="No. Registrasi harus diisi" Display="Dynamic" /></td>
<td>Tgl. Registrasi</td><td><asp:TextBox ID="txtTglReg" runat="server" /></td>
<td><asp:Label ID="lblNoBuktiRj" runat="server">No. Bukti Rawat Jalan</asp:Label></td>
<td><asp:TextBox ID="txtNoBuktiRj" runat="server" /><asp:TextBox ID="txtNoBuktiMD" runat="server" /></td></tr>
<tr><td>No. JO</td><td><asp:TextBox ID="txtNoJO" runat="server" /></td>
<td>Kode Layan</td><td><asp:TextBox ID="txtKdLayan" runat="server" /></td>
<td>Poliklinik</td><td><asp:DropDownList ID="ddlPoliklinik" runat="server" /></td></tr>
<tr><td>Pasien</td><td><asp:Label ID="lblNoRm" runat="server" /> <asp:Label ID="lbtnNamaPasien" runat="server" /> <asp:Label ID="lbtnkdseks" runat="server" /></td>
<td>Info</td><td><asp:Label ID="lbtnNamaPasienInfo" runat="server" /></td>
<td>Alamat</td><td><asp:Label ID="lbtnAlamat" runat="server" /> <asp:Label ID="lblTelp" runat="server" /> <asp:Label ID="lbtnTglLahir" runat="server" /></td></tr>
<tr><td>Kunjungan</td><td><asp:Label ID="lblTipeKunjungan" runat="server" /></td>
<td>Penjamin</td><td><asp:Label ID="lblKdJaminBayar" runat="server" /> <asp:Label ID="lblNmJaminBayar" runat="server" /></td>
<td>Status / Alergi</td><td><asp:TextBox ID="txtStatusPasien" runat="server" /> <asp:TextBox ID="txtAlergiPasien" runat="server" /></td></tr>
<tr><td>Jenis Pasien</td><td><asp:DropDownList ID="ddlJenisPasien" runat="server" AutoPostBack="true" /></td>
<td colspan="4"><asp:Panel ID="pnlInstansi" runat="server">
<asp:LinkButton ID="lbtnKodeInstansi" runat="server" CausesValidation="false">Perusahaan</asp:LinkButton>
<asp:TextBox ID="lblKodePerusahaan" runat="server" AutoPostBack="true" /> <asp:TextBox ID="lblPerusahaan" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvInstansi" runat="server" ControlToValidate="lblKodePerusahaan" ErrorMessage="Perusahaan harus diisi" Display="Dynamic" />
</asp:Panel></td></tr>
<tr><td><asp:LinkButton ID="lbtnDokter" runat="server" CausesValidation="false">Dokter</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeDokter" runat="server" AutoPostBack="true" /> <asp:TextBox ID="lblNamaDokter" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvDokter" runat="server" ControlToValidate="txtKodeDokter" ErrorMessage="Dokter harus diisi" Display="Dynamic" /></td>
<td><asp:LinkButton ID="lbtnKodeGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" /> <asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" /></td>
<td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic" /></td></tr>
<tr><td>Jenis Penjualan</td><td><asp:DropDownList ID="ddlJenisPenjualan" runat="server" /></td>
<td>Jenis Resep</td><td><asp:DropDownList ID="ddlJenisResep" runat="server" /></td>
<td>Tipe Resep</td><td><asp:DropDownList ID="ddlTipePenjualanResep" runat="server" /></td></tr>
<tr><td colspan="6"><asp:Panel ID="pnlPMedis" runat="server">Penunjang Medis <asp:DropDownList ID="ddlPMedis" runat="server" /></asp:Panel>
<asp:Panel ID="pnlTxtResep" runat="server">Resep <asp:TextBox ID="txtResepPasien" runat="server" TextMode="MultiLine" /></asp:Panel>
<asp:Panel ID="pnlTxtCatatanKlinis" runat="server">Catatan Klinis <asp:TextBox ID="txtCatatanklinis" runat="server" TextMode="MultiLine" /></asp:Panel></td></tr>
</table>

<asp:Panel ID="PanelROPAddNewRow" runat="server">
<asp:TextBox ID="txtCounter" runat="server" style="display:none" />
<table>
<tr><td><asp:CheckBox ID="chkR" runat="server" AutoPostBack="true" Text="Racikan (R)" /></td>
<td colspan="3"><asp:Panel ID="PanelPilihResep" runat="server">Ikut R <asp:DropDownList ID="ddlR" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvResep" runat="server" ControlToValidate="ddlR" ErrorMessage="Resep yang diikuti harus dipilih" Display="Dynamic" /></asp:Panel></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td>
<td><asp:TextBox ID="AddNewRow_txtKodeBarang" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="AddNewRow_txtKodeBarang" ErrorMessage="Kode Barang harus diisi" Display="Dynamic" />
<asp:TextBox ID="AddNewRow_lblNamaBarang" runat="server" ReadOnly="true" /></td>
<td colspan="2"><asp:Panel ID="PanelSubsObat" runat="server"><asp:LinkButton ID="lbtnSubsBarang" runat="server" CausesValidation="false">Substitusi</asp:LinkButton>
<asp:TextBox ID="AddNewRow_txtSubsBarang" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtSubsBarang" runat="server" ControlToValidate="AddNewRow_txtSubsBarang" ErrorMessage="Barang substitusi harus diisi" Display="Dynamic" /></asp:Panel></td></tr>
<tr><td><asp:CheckBox ID="chkNonStock" runat="server" Text="Non Stock" /></td>
<td><asp:CheckBox ID="chkJamin" runat="server" AutoPostBack="true" Text="Dijamin" /> <asp:Label ID="AddNewRow_lbljamin" runat="server" /></td>
<td><asp:RadioButton ID="AddNewRow_rbtnSatuan" runat="server" GroupName="AddNewRow_Tipe" AutoPostBack="true" Text="Satuan" />
<asp:RadioButton ID="AddNewRow_rbtnKadar" runat="server" GroupName="AddNewRow_Tipe" AutoPostBack="true" Text="Kadar" /></td>
<td>Kadar <asp:Label ID="lblKadar" runat="server" /> <asp:Label ID="lblKdSatuan" runat="server" /> <asp:Label ID="lblSatuanKc" runat="server" /> Potong <asp:Label ID="lblPotong" runat="server" /> <asp:Label ID="lblLabel" runat="server" /></td></tr>
<tr><td>Jumlah</td><td><asp:TextBox ID="AddNewRow_txtJumlahObat" runat="server" AutoPostBack="true" />
<asp:CompareValidator ID="cvJumlahObat" runat="server" ControlToValidate="AddNewRow_txtJumlahObat" ErrorMessage="Jumlah obat harus diisi" Display="Dynamic" Operator="NotEqual" ValueToCompare="0.00" Type="String" />
<asp:TextBox ID="AddNewRow_Satuan" runat="server" ReadOnly="true" /><asp:TextBox ID="AddNewRow_Satuan_code" runat="server" style="display:none" /></td>
<td colspan="2"><asp:Panel ID="pnlJmlKemasR" runat="server">Jumlah R <asp:TextBox ID="AddNewRow_txtJumlahR" runat="server" AutoPostBack="true" /> <asp:Label ID="lblErrorJmlR" runat="server" />
<asp:Label ID="lbtnKodeKemasanR" runat="server">Embalace R</asp:Label> <asp:DropDownList ID="AddNewRow_ddlKodeKemasanR" runat="server" AutoPostBack="true" />
<asp:Label ID="AddNewRow_lblNamaKemasanR" runat="server" /> <asp:Label ID="AddNewRow_lblHargaKemasanR" runat="server" /></asp:Panel></td></tr>
<tr><td colspan="2"><asp:Panel ID="pnlJmlKemasO" runat="server">Jumlah Kemasan <asp:TextBox ID="AddNewRow_txtJumlahO" runat="server" AutoPostBack="true" />
<asp:Label ID="lbtnKodeKemasanO" runat="server">Embalace</asp:Label> <asp:DropDownList ID="AddNewRow_ddlKodeKemasanO" runat="server" AutoPostBack="true" />
<asp:Label ID="AddNewRow_lblNamaKemasanO" runat="server" /> <asp:Label ID="AddNewRow_lblHargaKemasanO" runat="server" /></asp:Panel></td>
<td colspan="2"><asp:Panel ID="pnlUangR" runat="server">Uang R <asp:DropDownList ID="AddNewRow_ddlUangR" runat="server" /> <asp:Label ID="AddNewRow_lblUangR" runat="server" /></asp:Panel></td></tr>
<tr><td>Hasil</td><td><asp:TextBox ID="AddNewRow_Hasil" runat="server" /> Stok <asp:Label ID="AddNewRow_QtyStock" runat="server" /></td>
<td>Expired</td><td><asp:TextBox ID="AddNewRow_TglExpired" runat="server" /></td></tr>
<tr><td>Diskon %</td><td><asp:TextBox ID="AddNewRow_txtDiskon" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="chkdiskon" runat="server" Enabled="false" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="AddNewRow_txtDiskon" ErrorMessage="Diskon harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="AddNewRow_txtDiskon" ErrorMessage="Diskon 0 sampai 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" /></td>
<td>Harga / Selisih</td><td><asp:TextBox ID="AddNewRow_txtHarga" runat="server" AutoPostBack="true" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="AddNewRow_txtHarga" ErrorMessage="Harga harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:TextBox ID="AddNewRow_txtSelisih" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="AddNewRow_chkCito" runat="server" AutoPostBack="true" Text="Cito" /></td></tr>
<tr><td>Total</td><td><asp:TextBox ID="AddNewRow_txtTotal" runat="server" ReadOnly="true" /></td>
<td>Qty Ditagih</td><td><asp:TextBox ID="AddNewRow_txtQtyDitagih" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnAturanPakai" runat="server" CausesValidation="false">Aturan Pakai</asp:LinkButton></td>
<td><asp:TextBox ID="AddNewRow_txtAturanPakai" runat="server" AutoPostBack="true" /> <asp:TextBox ID="AddNewRow_lblAturanPakai" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvAturanPakai" runat="server" ControlToValidate="AddNewRow_txtAturanPakai" ErrorMessage="Aturan pakai harus diisi" Display="Dynamic" /></td>
<td>Aturan Lain</td><td><asp:TextBox ID="AddNewRow_txtAturanPakaiLain" runat="server" /> <asp:CheckBox ID="chkObatDalam" runat="server" Text="Obat Dalam" /></td></tr>
<tr><td>HPR / Dasar</td><td><asp:TextBox ID="AddNewRow_txtHpr" runat="server" ReadOnly="true" /> <asp:TextBox ID="AddNewRow_txtHargaDsr" runat="server" ReadOnly="true" /></td>
<td>Markup / Coverage</td><td><asp:TextBox ID="AddNewRow_txtMarkUp" runat="server" ReadOnly="true" /> <asp:TextBox ID="AddNewRow_txtCoverage" runat="server" ReadOnly="true" /></td></tr>
<tr><td colspan="4"><asp:Label ID="lblError" runat="server" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Item" /> <asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" /></td></tr>
</table>
</asp:Panel>

<asp:DataGrid ID="gridResep" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="_lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' />
<asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' />
<asp:Label ID="_lblIkutObat" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "ikutobat") %>' />
<asp:Label ID="_lblLokasi" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "kdlokasi") %>' />
<asp:Label ID="_lblTipe" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "tipe") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama" SortExpression="nmdesc1"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="R"><ItemTemplate><asp:CheckBox ID="_chkResep" runat="server" Enabled="false" Checked='<%# DataBinder.Eval(Container.DataItem, "jenis") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah"><ItemTemplate><asp:Label ID="_lblQtySatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtysatuan") %>' />
<asp:Label ID="_lblSatuanObat" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satobat") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jml R"><ItemTemplate><asp:Label ID="_lblQtyResep" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtyresep", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Hasil"><ItemTemplate><asp:Label ID="_lblHasil" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "hasil", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblQtyDitagih" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "qtyditagih", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "hargajual", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Selisih"><ItemTemplate><asp:Label ID="_lblSelisih" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "selisih", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon %"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Embalace"><ItemTemplate><asp:Label ID="_lblKodeKemasanR" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kemas") %>' />
<asp:Label ID="_lblEmbalaceR" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "embalace", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblKodeKemasanO" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kemasO") %>' />
<asp:Label ID="_lblQtyKemasO" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtykemasO", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblEmbalaceO" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "embalaceO", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblKdUangR" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "kduangr") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Aturan"><ItemTemplate><asp:Label ID="_lblAturan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "aturan") %>' />
<asp:Label ID="_lblAturanLain" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "aturanPakaiLain") %>' />
<asp:CheckBox ID="_chkObatDalam" runat="server" Enabled="false" Checked='<%# DataBinder.Eval(Container.DataItem, "ObatDalam") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dijamin"><ItemTemplate><asp:CheckBox ID="_chkJamin" runat="server" Enabled="false" Checked='<%# DataBinder.Eval(Container.DataItem, "jamin") %>' />
<asp:Label ID="_lblExpired" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "expired", "{0:dd-MM-yyyy}") %>' />
<asp:Label ID="_lblHpr" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "hpr", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblHargaDsr" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "hargadsr", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblMarkUp" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "markup", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblCoverage" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "coverage", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="txtRecCount" runat="server" />

<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server">Total</asp:Label></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td>
<td>Total Selisih</td><td><asp:TextBox ID="lblTotalSelisih" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:CheckBox ID="chkPPn" runat="server" AutoPostBack="true" Text="PPn" /> <asp:Label ID="lblKetPPn" runat="server" /> %</td><td><asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" /></td>
<td>Total + PPn</td><td><asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon % / Rp</td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" /> <asp:TextBox ID="txtHdDiskonRp" runat="server" /></td>
<td><asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" /></td>
<td><asp:Button ID="btnReCalculate" runat="server" Text="Hitung Ulang" CausesValidation="false" /> <asp:Button ID="btnBayar" runat="server" Text="Bayar" CausesValidation="false" /></td></tr>
</table>
<asp:Panel ID="pnlPosting" runat="server">Resep sudah diposting. <asp:Button ID="btnUnposting" runat="server" Text="Unposting" /></asp:Panel>

<table>
<tr><td><asp:Button ID="PrintCetakNotaResep" runat="server" Text="Cetak Nota" CausesValidation="false" />
<asp:Button ID="btnCetakNotaResep" runat="server" Text="Nota Resep" CausesValidation="false" />
<asp:Button ID="btnCetakSalinanResep" runat="server" Text="Salinan Resep" CausesValidation="false" />
<asp:Button ID="btnCetakResepDokter" runat="server" Text="Resep Dokter" CausesValidation="false" /></td></tr>
<tr><td><asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="ctkNotaResep" Selected="True">Nota Resep</asp:ListItem>
<asp:ListItem Value="ctkSalinanResep">Salinan Resep</asp:ListItem>
<asp:ListItem Value="ctkResep">Resep</asp:ListItem>
<asp:ListItem Value="ctkObatDalam">Obat Dalam</asp:ListItem>
<asp:ListItem Value="ctkObatLuar">Obat Luar</asp:ListItem>
</asp:RadioButtonList>
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" /></td></tr>
<tr><td>Etiket: <asp:RadioButtonList ID="rdbEtiket" runat="server" RepeatDirection="Horizontal" />
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" />
<asp:ImageButton ID="btnRightPanelPrintEtiket" runat="server" AlternateText="Cetak Etiket" CausesValidation="false" />
<asp:Button ID="btnObatDalam" runat="server" Text="Etiket Obat Dalam" CausesValidation="false" />
<asp:Button ID="btnObatLuar" runat="server" Text="Etiket Obat Luar" CausesValidation="false" />
<asp:Button ID="btnObatDalamLuar" runat="server" Text="Etiket Obat" CausesValidation="false" /></td></tr>
</table>
<uc:gridResep ID="gridResepIncl" runat="server" />
</form>
</body>
</html>
