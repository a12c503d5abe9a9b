<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest.pr" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Permintaan Pembelian (PR)</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Permintaan Pembelian (PR)</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoBukti" runat="server" CausesValidation="false">No. Bukti</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" MaxLength="10" /></td></tr>
<tr><td>Tanggal / Jam</td><td><uc:calendarModule2 ID="cal" runat="server" /> <asp:TextBox ID="txtJamMinta" runat="server" Columns="5" MaxLength="5" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" Columns="6" />
<asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" Columns="50" /></td></tr>
<tr><td>Satuan / QOH / ROP</td><td><asp:TextBox ID="Info_txtSatuan" runat="server" ReadOnly="true" Columns="8" />
<asp:TextBox ID="Info_txtQOH" runat="server" ReadOnly="true" Columns="10" />
<asp:TextBox ID="Info_txtROP" runat="server" ReadOnly="true" Columns="15" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlPosting" runat="server">
<asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" />
<asp:Button ID="btnUnposting" runat="server" Text="Unposting" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelPermintaanAddNewRow" runat="server">
<table>
<tr><td>Counter</td><td><asp:TextBox ID="Permintaan_AddNewRow_txtCounter" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Item</asp:LinkButton></td>
<td><asp:TextBox ID="Permintaan_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="Permintaan_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" Columns="40" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton></td>
<td><asp:TextBox ID="Permintaan_AddNewRow_txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="Permintaan_AddNewRow_lblNamaSupplier" runat="server" ReadOnly="true" Columns="40" /></td></tr>
<tr><td>Jenis Item</td><td><asp:TextBox ID="Permintaan_AddNewRow_txtJenisitem" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Permintaan_AddNewRow_txtKuantitas" runat="server" Columns="10" />
<asp:DropDownList ID="Permintaan_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Permintaan_AddNewRow_txtFaktor" runat="server" ReadOnly="true" Columns="8" />
On order <asp:TextBox ID="Permintaan_AddNewRow_txtOPO" runat="server" ReadOnly="true" Columns="10" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="Permintaan_AddNewRow_txtharga" runat="server" Columns="15" /></td></tr>
<tr><td>Diskon (%)</td><td><asp:TextBox ID="Permintaan_AddNewRow_txtDiskon" runat="server" Columns="6" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvPermintaan_AddNewRow_txtKodeItem" runat="server" ControlToValidate="Permintaan_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPermintaan_AddNewRow_txtNamaItem" runat="server" ControlToValidate="Permintaan_AddNewRow_lblNamaItem" ErrorMessage="Kode item tidak dikenal" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPermintaan_AddNewRow_txtKuantitas" runat="server" ControlToValidate="Permintaan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="Permintaan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="Permintaan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus lebih besar dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:RequiredFieldValidator ID="rfvPermintaan_AddNewRow_txtHarga" runat="server" ControlToValidate="Permintaan_AddNewRow_txtharga" ErrorMessage="Harga harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="Permintaan_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:RequiredFieldValidator ID="rfvPermintaan_AddNewRow_txtDiskon" runat="server" ControlToValidate="Permintaan_AddNewRow_txtDiskon" ErrorMessage="Diskon harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="Permintaan_AddNewRow_txtDiskon" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="Permintaan_AddNewRow_txtDiskon" ErrorMessage="Diskon antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<br /><asp:Button ID="Permintaan_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Permintaan_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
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
<asp:TemplateColumn HeaderText="Supplier" SortExpression="kdsupplier"><ItemTemplate><asp:Label ID="_lblKodeSupplier" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdsupplier") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Supplier" SortExpression="nmsupplier"><ItemTemplate><asp:Label ID="_lblNamaSupplier" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmsupplier") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qtyminta"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtyminta", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan" SortExpression="satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td>Total</td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon</td><td><asp:TextBox ID="lblDiskon" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Total setelah diskon</td><td><asp:TextBox ID="lblTotalAftDisc" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:RadioButtonList ID="rdbCetakan" runat="server">
<asp:ListItem Value="ctkCetakPR" Selected="True">Cetak PR</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
