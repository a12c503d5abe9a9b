<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRJ.returResep" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="PatientBanner" Src="~/PatientBanner.ascx" %>
<%@ Register TagPrefix="uc" TagName="gridRetur" Src="~/gridRetur.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Retur Resep Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Retur Resep Rawat Jalan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<uc:PatientBanner ID="PatientBanner" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>No. Retur</td><td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" MaxLength="15" />
<asp:LinkButton ID="lbtnNoBukti" runat="server" CausesValidation="false">...</asp:LinkButton></td>
<td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" MaxLength="10" /></td></tr>
<tr><td>No. Resep</td><td><asp:TextBox ID="txtNoResep" runat="server" AutoPostBack="true" MaxLength="15" />
<asp:LinkButton ID="lbtnNoResep" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:RequiredFieldValidator ID="rfvNoResep" runat="server" ControlToValidate="txtNoResep" ErrorMessage="No. Resep harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
<td>Tgl. Resep</td><td><asp:TextBox ID="txtTglResep" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblNoreg" runat="server" Text="No. Registrasi" /></td><td><asp:TextBox ID="txtNoReg" runat="server" ReadOnly="true" /></td>
<td>Tgl. Registrasi</td><td><asp:TextBox ID="txtTglReg" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Pasien</td><td colspan="3"><asp:Label ID="lbtnNamaPasienInfo" runat="server" /> <asp:Label ID="lbtnSeks" runat="server" />
No. RM <asp:Label ID="lblNoRm" runat="server" /> <asp:Label ID="lbtnNamaPasien" runat="server" /> <asp:Label ID="lbtnAlamat" runat="server" />
<asp:Label ID="lblTelp" runat="server" /> <asp:Label ID="lbtnTglLahir" runat="server" /> <asp:Label ID="lblTipeKunjungan" runat="server" />
<asp:Label ID="lblKodePerusahaan" runat="server" /> <asp:Label ID="lblPerusahaan" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblDokter" runat="server" Text="Dokter" /></td><td><asp:TextBox ID="txtKodeDokter" runat="server" ReadOnly="true" /> <asp:TextBox ID="lblNamaDokter" runat="server" ReadOnly="true" /></td>
<td>Poliklinik</td><td><asp:DropDownList ID="ddlPoliklinik" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" />
<asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
<td><asp:Label ID="lblLokasi" runat="server" Text="Lokasi" /></td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Alasan Retur</td><td><asp:DropDownList ID="ddlAlsRetur" runat="server" /></td>
<td>Jenis Retur</td><td><asp:DropDownList ID="ddlJenisRetur" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkPosting" runat="server" Text="Posting" Enabled="false" /></td><td></td><td><asp:Button ID="btnSalinRetur" runat="server" Text="Salin Resep" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlPosting" runat="server">Retur ini sudah diposting.
<asp:Button ID="btnUnposting" runat="server" Text="Unposting" CausesValidation="false" />
</asp:Panel>
<uc:gridRetur ID="gridRetur" runat="server" />
<asp:DataGrid ID="gridReturResep" runat="server" AutoGenerateColumns="false" AllowSorting="true" DataKeyField="counter">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="_lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# Eval("kdbarang") %>' />
<asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# Eval("expired", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah" SortExpression="qtysatuan"><ItemTemplate><asp:Label ID="_lblQtySatuan" runat="server" Text='<%# Eval("qtysatuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuanObat" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("hargajual", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Selisih"><ItemTemplate><asp:Label ID="_lblSelisih" runat="server" Text='<%# Eval("selisih", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon %"><ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# Eval("diskonpc") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Embalace R"><ItemTemplate><asp:Label ID="_lblEmbalaceR" runat="server" Text='<%# Eval("embalacer") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Embalace O"><ItemTemplate><asp:Label ID="_lblEmbalaceO" runat="server" Text='<%# Eval("embalaceo") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Uang R"><ItemTemplate><asp:Label ID="_lblKdUangR" runat="server" Text='<%# Eval("kduangr") %>' /> <asp:Label ID="_lblUangR" runat="server" Text='<%# Eval("uangr") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# Eval("subtotal") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server" Text="Total" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:CheckBox ID="chkPPn" runat="server" Text="PPn" AutoPostBack="true" /> <asp:Label ID="lblKetPPn" runat="server" /> %</td><td><asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Total + PPn</td><td><asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Panel ID="panelReturRspAddNewRow" runat="server">
<asp:TextBox ID="txtCounter" runat="server" style="display:none" />
<table>
<tr><td>Kode Barang</td><td><asp:TextBox ID="AddNewRow_txtKodeBarang" runat="server" MaxLength="20" />
<asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:TextBox ID="AddNewRow_lblNamaBarang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Jumlah Retur</td><td><asp:TextBox ID="AddNewRow_txtJumlahObat" runat="server" /> dari <asp:Label ID="AddNewRow_QtyResep" runat="server" />
<asp:TextBox ID="AddNewRow_Satuan" runat="server" /> <asp:Label ID="lblError" runat="server" /></td></tr>
<tr><td>Tgl. Expired</td><td><asp:TextBox ID="AddNewRow_TglExpired" runat="server" MaxLength="10" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="AddNewRow_txtHarga" runat="server" /> Selisih <asp:TextBox ID="AddNewRow_txtSelisih" runat="server" /></td></tr>
<tr><td>Embalace R / O</td><td><asp:TextBox ID="AddNewRow_txtEmbalaceR" runat="server" /> <asp:TextBox ID="AddNewRow_txtEmbalaceO" runat="server" /></td></tr>
<tr><td>Diskon %</td><td><asp:TextBox ID="AddNewRow_txtDiskon" runat="server" /></td></tr>
<tr><td>Uang R</td><td><asp:DropDownList ID="AddNewRow_ddlUangR" runat="server" AutoPostBack="true" /> <asp:Label ID="AddNewRow_lblUangR" runat="server" /></td></tr>
<tr><td>Total</td><td><asp:TextBox ID="AddNewRow_txtTotal" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="AddNewRow_txtKodeBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="AddNewRow_txtJumlahObat" ErrorMessage="Jumlah retur harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvJumlahObat" runat="server" ControlToValidate="AddNewRow_txtDiskon" ErrorMessage="Diskon harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="AddNewRow_txtHarga" ErrorMessage="Harga harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvSelisih" runat="server" ControlToValidate="AddNewRow_txtSelisih" ErrorMessage="Selisih harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvQty" runat="server" ControlToValidate="AddNewRow_txtEmbalaceR" ErrorMessage="Embalace R harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvQty2" runat="server" ControlToValidate="AddNewRow_txtEmbalaceO" ErrorMessage="Embalace O harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Baris" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelSalinRetur" runat="server">
<asp:DataGrid ID="gridSalinRetur" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" />
<asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Resep"><ItemTemplate><asp:Label ID="_lblNoResep" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah Jual"><ItemTemplate><%# Eval("qtyditagih") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah Retur"><ItemTemplate><asp:TextBox ID="txtQtyRetur" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satobat") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("hargajual", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Selisih"><ItemTemplate><asp:Label ID="_lblSelisih" runat="server" Text='<%# Eval("selisih", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon %"><ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# Eval("diskonpc") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# Eval("expired", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kemasan R"><ItemTemplate><asp:Label ID="_lblQtyKemasR" runat="server" Text='<%# Eval("hasil") %>' /> <asp:Label ID="_lblKemasR" runat="server" Text='<%# Eval("kemas") %>' /> <asp:Label ID="_lblEmbalaceR" runat="server" Text='<%# Eval("embalace") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kemasan O"><ItemTemplate><asp:Label ID="_lblQtyKemasO" runat="server" Text='<%# Eval("qtykemaso") %>' /> <asp:Label ID="_lblKemasO" runat="server" Text='<%# Eval("kemaso") %>' /> <asp:Label ID="_lblEmbalaceO" runat="server" Text='<%# Eval("embalaceo") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Uang R"><ItemTemplate><asp:Label ID="_lblKdUangR" runat="server" Text='<%# Eval("kduangr") %>' /> <asp:Label ID="_lblUangR" runat="server" Text='<%# Eval("uangr") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:ValidationSummary ID="ValidationSummarySalin" runat="server" />
<asp:Button ID="btnSaveRetur" runat="server" Text="Simpan Retur" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<asp:RadioButtonList ID="rdbCetakan" runat="server"><asp:ListItem Value="ctkCetakRetur" Selected="True">Cetak Retur</asp:ListItem></asp:RadioButtonList>
<asp:TextBox ID="txtJmlLabel" runat="server" Text="1" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
