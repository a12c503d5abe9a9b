<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.ROP.rop" %>
<!DOCTYPE html>
<html>
<head><title>ROP per Lokasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Reorder Point (ROP) per Lokasi</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<%-- Declared by the designer, but no control of the page's own level is left for them: the check grid's levels sit in its rows. --%>
<asp:CompareValidator ID="cvStock" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStock1" runat="server" Visible="false" />
<asp:CompareValidator ID="cvStock2" runat="server" Visible="false" />
<asp:Panel ID="pnlHeader" runat="server">
<table>
<tr><td>Gudang</td><td><asp:Label ID="lblGudang" runat="server" /></td></tr>
<tr><td>Lokasi</td><td><asp:Label ID="lblLokasi" runat="server" /></td></tr>
</table>
<asp:LinkButton ID="lBtnAddNewRow" runat="server" CausesValidation="false">Tambah Item</asp:LinkButton>
<asp:LinkButton ID="lBtnLihatData" runat="server" CausesValidation="false">Lihat Data</asp:LinkButton>
<asp:LinkButton ID="lBtnLihatDataHide" runat="server" CausesValidation="false">Sembunyikan Data</asp:LinkButton>
<asp:Panel ID="pnlgridROP" runat="server">
<asp:DataGrid ID="gridROP" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" AllowSorting="true">
<PagerStyle Mode="NumericPages" />
<Columns>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmdesc1"><ItemTemplate><asp:Label ID="_lblNamaBarang" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Stok Min" SortExpression="stokmin"><ItemTemplate><asp:Label ID="_lblStockMin" runat="server" Text='<%# Eval("stokmin") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Stok Max" SortExpression="stokmax"><ItemTemplate><asp:Label ID="_lblStockMax" runat="server" Text='<%# Eval("stokmax") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnSelect" runat="server" CommandName="select" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
</asp:Panel>
Pilih item menurut huruf awal namanya:
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<asp:Panel ID="panelROPAddNewRow" runat="server">
<table>
<tr><td>Kode Item</td><td><asp:TextBox ID="ROP_AddNewRow_txtKodeBarang" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>Nama Item</td><td><asp:TextBox ID="ROP_AddNewRow_txtNamaBarang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Stok Min</td><td><asp:TextBox ID="ROP_AddNewRow_txtStockMin" runat="server" /></td></tr>
<tr><td>Stok Max</td><td><asp:TextBox ID="ROP_AddNewRow_txtStockMax" runat="server" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvROP_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="ROP_AddNewRow_txtKodeBarang" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvLokasi_AddNewRow_txtNamaBarang" runat="server" ControlToValidate="ROP_AddNewRow_txtNamaBarang" ErrorMessage="Nama item harus diisi: kode item tidak dikenal" Display="Dynamic" />
<asp:CompareValidator ID="cvStockMin" runat="server" ControlToValidate="ROP_AddNewRow_txtStockMin" ErrorMessage="Stok min harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvStockMin1" runat="server" ControlToValidate="ROP_AddNewRow_txtStockMin" ErrorMessage="Stok min tidak boleh negatif" Display="Dynamic" Operator="GreaterThanEqual" ValueToCompare="0" Type="Double" />
<asp:CompareValidator ID="cvStockRange" runat="server" ControlToValidate="ROP_AddNewRow_txtStockMin" ControlToCompare="ROP_AddNewRow_txtStockMax" ErrorMessage="Stok min tidak boleh melebihi stok max" Display="Dynamic" Operator="LessThanEqual" Type="Double" />
<asp:CompareValidator ID="cvStockMax" runat="server" ControlToValidate="ROP_AddNewRow_txtStockMax" ErrorMessage="Stok max harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvStockMax1" runat="server" ControlToValidate="ROP_AddNewRow_txtStockMax" ErrorMessage="Stok max tidak boleh negatif" Display="Dynamic" Operator="GreaterThanEqual" ValueToCompare="0" Type="Double" />
<asp:Button ID="ROP_btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="ROP_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="pnlCheckList" runat="server">
Item berhuruf awal <asp:Label ID="lblSelectedSearchList" runat="server" />
<asp:DataGrid ID="gridCheckROP" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" AllowSorting="true">
<PagerStyle Mode="NumericPages" />
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmdesc1"><ItemTemplate><asp:Label ID="_lblNamaBarang" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Stok Min"><ItemTemplate><asp:TextBox ID="_txtStockMin" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Stok Max"><ItemTemplate><asp:TextBox ID="_txtStockMax" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSave" runat="server" Text="Simpan Pilihan" CausesValidation="false" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
