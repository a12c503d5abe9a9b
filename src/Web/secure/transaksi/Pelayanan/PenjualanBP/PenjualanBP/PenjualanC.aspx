<%@ Page Language="vb" AutoEventWireup="false" EnableEventValidation="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanBP.PenjualanBP.PenjualanC" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Penjualan ke Customer</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Penjualan ke Customer / Cabang</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlposting" runat="server"><b>POSTED</b></asp:Panel>
<asp:Panel ID="pnlvoid" runat="server"><b>VOID</b></asp:Panel>
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoBukti" runat="server" Text="No. Bukti" /></td><td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" /></td>
    <td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" /></td>
    <td>No. SP</td><td><asp:TextBox ID="txtNoSp" runat="server" /></td>
    <td><asp:Label ID="lblKeterangan" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeGudang" runat="server" Text="Gudang" /></td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" /><asp:RequiredFieldValidator ID="rfvKodeGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" /></td>
    <td colspan="2"><asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" /></td>
    <td><asp:Label ID="lblLokasi" runat="server" Text="Lokasi" /></td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td><td></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeCustomer" runat="server" Text="Customer" /></td><td><asp:TextBox ID="txtKodeCustomer" runat="server" AutoPostBack="true" /><asp:RequiredFieldValidator ID="rfvKodeCustomer" runat="server" ControlToValidate="txtKodeCustomer" ErrorMessage="Customer harus diisi" Display="Dynamic" /></td>
    <td colspan="5"><asp:Label ID="lblInformasiCustomer" runat="server" /> <asp:Label ID="lblNamaCustomer" runat="server" /> <asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" /> <asp:Label ID="lblTelepon" runat="server" /> <asp:Label ID="lblFax" runat="server" /> <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td>No. Faktur Pajak</td><td><asp:TextBox ID="txtNoFPajak" runat="server" /></td>
    <td>Tgl. Faktur Pajak</td><td><uc:calendarModule2 ID="calTanggalFakturPajak" runat="server" /></td>
    <td colspan="3"><asp:CheckBox ID="chkPPn" runat="server" Text="PPn" AutoPostBack="true" /> <asp:CheckBox ID="chkPosting" runat="server" Text="Posting" onclick="return false;" /></td></tr>
</table>
</asp:Panel>
<p><asp:Button ID="btnUnposting" runat="server" Text="Batal Posting" CausesValidation="false" />
<asp:Button ID="btnCetak2" runat="server" Text="Cetak" /> <asp:Button ID="btnKonversiSatuan" runat="server" Text="Konversi Satuan" /> <asp:Button ID="btnSupplier" runat="server" Text="Supplier" /></p>
<asp:Panel ID="panelPenjCAddNewRow" runat="server">
<fieldset><legend>Item</legend>
<asp:TextBox ID="PenjC_AddNewRow_txtCounter" runat="server" Visible="false" />
<asp:LinkButton ID="lBtnKodeItem" runat="server" Text="Kode Item" /> <asp:TextBox ID="PenjC_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvPenjC_AddNewRow_txtKodeItem" runat="server" ControlToValidate="PenjC_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:TextBox ID="PenjC_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" />
Kuantitas <asp:TextBox ID="PenjC_AddNewRow_txtKuantitas" runat="server" />
Satuan <asp:DropDownList ID="PenjC_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="PenjC_AddNewRow_txtFaktor" runat="server" ReadOnly="true" />
Harga <asp:TextBox ID="PenjC_AddNewRow_txtharga" runat="server" />
Diskon % <asp:TextBox ID="PenjC_AddNewRow_txtDiskon" runat="server" />
<asp:Button ID="PenjC_btnAddNewRow" runat="server" Text="Simpan Item" /> <asp:Button ID="PenjC_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</fieldset>
</asp:Panel>
<asp:DataGrid ID="gridPenjC" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRow" runat="server" CommandName="_AddNewRow" Text="Tambah" CausesValidation="false" /></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" Text="Ubah" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" AlternateText="Hapus" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblfaktor" runat="server" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("harga", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon %"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# Eval("diskon") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# Eval("subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn Visible="false"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" /><asp:Label ID="_lblExpired" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td>Total</td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td><td>Diskon</td><td><asp:TextBox ID="lblDiskon" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Panel ID="panelPPn" runat="server">
PPn <asp:Label ID="lblKetPPn" runat="server" /> % <asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" />
</asp:Panel>
Total setelah diskon <asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" />
<fieldset><legend>Cetak</legend>
<asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="ctkPenjualanSubs" Selected="True">Penjualan</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</fieldset>
<asp:Panel ID="panelPembBebasAddNewRow" runat="server" Visible="false">
<asp:TextBox ID="PembBebas_AddNewRow_txtCounter" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtKodeItem" runat="server" />
<asp:Label ID="PembBebas_AddNewRow_lblNamaItem" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtKuantitas" runat="server" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="PembBebas_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="PembBebas_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus lebih dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:DropDownList ID="PembBebas_AddNewRow_ddlSatuan" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtFaktor" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtharga" runat="server" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="PembBebas_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:CheckBox ID="PembBebas_AddNewRow_chkPPN" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtDiskon" runat="server" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="PembBebas_AddNewRow_txtDiskon" ErrorMessage="Diskon antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="PembBebas_AddNewRow_txtDiskon" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:TextBox ID="PembBebas_AddNewRow_txtExpired" runat="server" />
<asp:Button ID="PembBebas_btnAddNewRow" runat="server" /> <asp:Button ID="PembBebas_btnDone" runat="server" />
<asp:DataGrid ID="gridPembBebas" runat="server" />
</asp:Panel>
</form>
</body>
</html>
