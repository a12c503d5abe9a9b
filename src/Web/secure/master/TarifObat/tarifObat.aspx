<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.TarifObat.tarifObat" %>
<!DOCTYPE html>
<html>
<head><title>Tarif Obat</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Tarif Obat per Pelayanan</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<%-- Declared by the designer, but this page has one quantity, not a minimum and a maximum: these have nothing to check. --%>
<asp:CompareValidator ID="cvStockRange" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStockMax" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStockMax1" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStock" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStock1" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStock2" runat="server" Visible="false" />
<asp:Panel ID="pnlHeader" runat="server">
<table>
<tr><td>Kode Pelayanan</td><td><asp:Label ID="lblKodeLayan" runat="server" /></td></tr>
<tr><td>Nama Pelayanan</td><td><asp:Label ID="lblNamaPelayanan" runat="server" /></td></tr>
</table>
<asp:DataGrid ID="gridTarifObat" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Kode Item"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdItem") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item"><ItemTemplate><asp:Label ID="_lblNamaBarang" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty"><ItemTemplate><asp:Label ID="_lblQty" runat="server" Text='<%# Eval("Qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("Satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnSelect" runat="server" CommandName="select" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
Tambah item menurut huruf awal namanya:
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<asp:Panel ID="panelROPAddNewRow" runat="server">
<table>
<tr><td>Kode Item</td><td><asp:TextBox ID="ROP_AddNewRow_txtKodeBarang" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>Nama Item</td><td><asp:TextBox ID="ROP_AddNewRow_txtNamaBarang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Qty</td><td><asp:TextBox ID="ROP_AddNewRow_txtQty" runat="server" /> <asp:DropDownList ID="AddNewRow_ddlSatuan" runat="server" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvROP_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="ROP_AddNewRow_txtKodeBarang" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvLokasi_AddNewRow_txtNamaBarang" runat="server" ControlToValidate="ROP_AddNewRow_txtNamaBarang" ErrorMessage="Nama item harus diisi: kode item tidak dikenal" Display="Dynamic" />
<asp:CompareValidator ID="cvStockMin" runat="server" ControlToValidate="ROP_AddNewRow_txtQty" ErrorMessage="Qty harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvStockMin1" runat="server" ControlToValidate="ROP_AddNewRow_txtQty" ErrorMessage="Qty tidak boleh negatif" Display="Dynamic" Operator="GreaterThanEqual" ValueToCompare="0" Type="Double" />
<asp:Button ID="ROP_btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="ROP_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="pnlCheckList" runat="server">
<asp:DataGrid ID="gridCheckTarifObat" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item"><ItemTemplate><asp:Label ID="_lblNamaBarang" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty"><ItemTemplate><asp:TextBox ID="_txtQty" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSave" runat="server" Text="Simpan Pilihan" CausesValidation="false" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
