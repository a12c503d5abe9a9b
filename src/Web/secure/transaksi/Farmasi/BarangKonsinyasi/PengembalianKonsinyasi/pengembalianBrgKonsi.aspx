<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.BarangKonsinyasi.PengembalianKonsinyasi.pengembalianBrgKonsi" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Pengembalian Barang Konsinyasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Pengembalian Barang Konsinyasi</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>No. Pengembalian</td><td><asp:TextBox ID="txtNoPengembalian" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lBtnNoPengembalian" runat="server" CausesValidation="false">...</asp:LinkButton></td>
<td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" MaxLength="10" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtGudang" runat="server" AutoPostBack="true" MaxLength="5" />
<asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" /></td>
<td><asp:Label ID="lblLokasi" runat="server" Text="Lokasi" /></td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Supplier</td><td colspan="3"><asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblNamaSupplier" runat="server" /></td></tr>
<tr><td colspan="4"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td>Catatan</td><td><asp:TextBox ID="txtcatatan" runat="server" MaxLength="50" /></td>
<td colspan="2"><asp:CheckBox ID="chkPPn" runat="server" Text="PPn" AutoPostBack="true" />
<asp:CheckBox ID="chkPosting" runat="server" Text="Posting" Enabled="false" /></td></tr>
<tr><td><asp:Label ID="lblReferenceNo" runat="server" Text="No. Pesan Konsinyasi" Visible="false" /></td>
<td colspan="3"><asp:TextBox ID="txtReferenceNo" runat="server" ReadOnly="true" Visible="false" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Kode supplier harus diisi" Display="Dynamic" />
<asp:Button ID="btnSalinFaktur" runat="server" Text="Salin Faktur" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="pnlposting" runat="server">
<b>Pengembalian ini sudah di-approve.</b>
<asp:Button ID="btnUpdate" runat="server" Text="Update Keterangan" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelPenerimaanAddNewRow" runat="server">
<table>
<tr><td>Kode Item</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="Penerimaan_AddNewRow_txtCounter" runat="server" style="display:none" />
<asp:LinkButton ID="lBtnCounter" runat="server" CausesValidation="false" Visible="false">...</asp:LinkButton></td>
<td>Nama Item</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtNamaItem" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtKuantitas" runat="server" AutoPostBack="true" /></td>
<td>Satuan</td><td><asp:DropDownList ID="Penerimaan_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Penerimaan_AddNewRow_txtFaktor" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtharga" runat="server" AutoPostBack="true" /></td>
<td>Diskon (%)</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonPc" runat="server" AutoPostBack="true" />
<asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonRp" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Jumlah</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtJumlah" runat="server" ReadOnly="true" /></td>
<td>Expired</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtExpired" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvPenerimaan_AddNewRow_txtKodeItem" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKuantitas" ErrorMessage="Qty Kembali harus lebih dari 0 !" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc" ErrorMessage="Diskon harus antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvDiskonRp" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonRp" ErrorMessage="Diskon (Rp) harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Button ID="Penerimaan_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Penerimaan_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridPenerimaan" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="_lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" AlternateText="Hapus" CausesValidation="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Edit</asp:LinkButton></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang">
<ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmdesc1">
<ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmdesc1") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas">
<ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtyback") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan">
<ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor">
<ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga">
<ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga", "{0:#,##0.00}") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)">
<ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc") %>' />
<asp:Label ID="_lblDiskonRp" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonrp", "{0:#,##0.00}") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah">
<ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired">
<ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "expiredGrid") %>' /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server" Text="Total" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Total Diskon Item</td><td><asp:TextBox ID="txtTotalDiskonDT" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonPc" runat="server" Text="Diskon (%)" /></td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonRp" runat="server" Text="Diskon (Rp)" /></td><td><asp:TextBox ID="txtHdDiskonRp" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblPPn" runat="server" />%)</td><td><asp:TextBox ID="txtPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblMaterai" runat="server" Text="Materai" /></td><td><asp:TextBox ID="txtMaterai" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalAkhir" runat="server" Text="Total Akhir" /></td><td><asp:TextBox ID="lblTotalAkhir" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Panel ID="panelSalinFaktur" runat="server">
<h4>Salin Faktur Konsinyasi</h4>
<asp:DataGrid ID="gridSalinFaktur" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih">
<ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Terima" SortExpression="noterima">
<ItemTemplate><asp:Label ID="_lblNoTerima" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "noterima") %>' />
<asp:Label ID="_lblCounter" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang">
<ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="nmdesc1" HeaderText="Nama Item" SortExpression="nmdesc1" />
<asp:TemplateColumn HeaderText="Qty Kembali">
<ItemTemplate><asp:TextBox ID="_txtQtyKembali" runat="server" Columns="6" Text='<%# DataBinder.Eval(Container.DataItem, "qtysisa") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan">
<ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' />
x <asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga">
<ItemTemplate><asp:TextBox ID="_txtHarga" runat="server" Columns="10" Text='<%# DataBinder.Eval(Container.DataItem, "harga") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)">
<ItemTemplate><asp:TextBox ID="_txtDiskonPc" runat="server" Columns="5" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc") %>' /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSaveFaktur" runat="server" Text="Simpan" CausesValidation="false" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<div>
<asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="ctkPengembalianKonsiyasi" Selected="True">Pengembalian Konsinyasi</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" Text="1" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</div>
</form>
</body>
</html>
