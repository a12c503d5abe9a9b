<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai.pembelianCash" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Pembelian Tunai</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Pembelian Tunai</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoBukti" runat="server" CausesValidation="false">No. Bukti</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" MaxLength="10" />
Tanggal <asp:TextBox ID="txtTanggal" runat="server" Columns="10" MaxLength="10" />
<asp:RequiredFieldValidator ID="rfvTanggal" runat="server" ControlToValidate="txtTanggal" ErrorMessage="Tanggal harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" Columns="6" />
<asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvKodeGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:Label ID="lblLokasi" runat="server">Lokasi</asp:Label> <asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:Label ID="lblNamaSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Supplier harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:Button ID="btnSupplier" runat="server" Text="..." CausesValidation="false" Visible="false" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblKeterangan" runat="server">Keterangan</asp:Label></td><td><asp:DropDownList ID="ddlKeterangan" runat="server" /></td></tr>
<tr><td>Faktur pajak</td><td><asp:TextBox ID="txtNoFPajak" runat="server" /> Tanggal <asp:TextBox ID="txtTglFPajak" runat="server" Columns="10" /></td></tr>
<tr><td>PPn</td><td><asp:CheckBox ID="chkPPn" runat="server" AutoPostBack="true" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlPosting" runat="server"><asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" /></asp:Panel>
<asp:Panel ID="pnlVoid" runat="server">Transaksi ini sudah dibatalkan (void).</asp:Panel>
<asp:Panel ID="panelPembBebasAddNewRow" runat="server">
<table>
<tr><td>Counter</td><td><asp:TextBox ID="PembBebas_AddNewRow_txtCounter" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Item</asp:LinkButton></td>
<td><asp:TextBox ID="PembBebas_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="PembBebas_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" Columns="40" />
<asp:Button ID="btnKonversiSatuan" runat="server" Text="Konversi satuan" CausesValidation="false" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="PembBebas_AddNewRow_txtKuantitas" runat="server" Columns="10" />
<asp:DropDownList ID="PembBebas_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="PembBebas_AddNewRow_txtFaktor" runat="server" ReadOnly="true" Columns="8" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="PembBebas_AddNewRow_txtharga" runat="server" Columns="15" />
<asp:CheckBox ID="PembBebas_AddNewRow_chkPPN" runat="server" Text="PPn" /></td></tr>
<tr><td>Diskon (%)</td><td><asp:TextBox ID="PembBebas_AddNewRow_txtDiskon" runat="server" Columns="6" /></td></tr>
<tr><td>Expired (dd-MM-yyyy)</td><td><asp:TextBox ID="PembBebas_AddNewRow_txtExpired" runat="server" Columns="10" MaxLength="10" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvPembBebas_AddNewRow_txtKodeItem" runat="server" ControlToValidate="PembBebas_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPembBebas_AddNewRow_txtNamaItem" runat="server" ControlToValidate="PembBebas_AddNewRow_lblNamaItem" ErrorMessage="Kode item tidak dikenal" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="PembBebas_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="PembBebas_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus lebih besar dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="PembBebas_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="PembBebas_AddNewRow_txtDiskon" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="PembBebas_AddNewRow_txtDiskon" ErrorMessage="Diskon antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<br /><asp:Button ID="PembBebas_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="PembBebas_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridPembBebas" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qty", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="PPn"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" Enabled="false" Checked='<%# Convert.ToBoolean(DataBinder.Eval(Container.DataItem, "ppn")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskon", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "expired", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server">Total</asp:Label></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon</td><td><asp:TextBox ID="lblDiskon" runat="server" ReadOnly="true" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblKetPPn" runat="server" />%)</td><td><asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Total setelah PPn</td><td><asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnCetakPembelianTunai" runat="server" Text="Cetak" CausesValidation="false" Visible="false" />
<asp:RadioButtonList ID="rdbCetakan" runat="server">
<asp:ListItem Value="ctkPembelianTunai" Selected="True">Cetak pembelian tunai</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
