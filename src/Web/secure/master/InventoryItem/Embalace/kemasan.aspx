<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.Embalace.kemasan" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Kemasan / Embalase</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Kemasan / Embalase</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlHeader" runat="server">
<table>
<tr><td>Kode Kemasan</td><td><asp:TextBox ID="txtKodeKemasan" runat="server" AutoPostBack="true" MaxLength="5" />
<asp:LinkButton ID="lbtnKodeKemasan" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>Nama Kemasan</td><td><asp:TextBox ID="txtNamaKemasan" runat="server" MaxLength="50" /></td></tr>
<tr><td>Inisial</td><td><asp:TextBox ID="txtInisial" runat="server" MaxLength="10" /></td></tr>
<tr><td>Kode Barang</td><td><asp:TextBox ID="txtKodeBarang" runat="server" AutoPostBack="true" MaxLength="20" />
<asp:LinkButton ID="lbtnKodebarang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblNamaBarang" runat="server" /></td></tr>
<tr><td>Jenis Harga</td><td><asp:DropDownList ID="ddlJenisHarga" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKodeKemasan" runat="server" ControlToValidate="txtKodeKemasan" ErrorMessage="Kode kemasan harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvNama" runat="server" ControlToValidate="txtNamaKemasan" ErrorMessage="Nama kemasan harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvKodeBarang" runat="server" ControlToValidate="txtKodeBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
</asp:Panel>
<asp:Panel ID="pnlHargaSatuan" runat="server">Harga Satuan <asp:TextBox ID="txtHargaSatuan" runat="server" /></asp:Panel>
<asp:DataGrid ID="gridKemasan" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn SortExpression="jumlah1">
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Jumlah Minimum</HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblJmlMinimum" runat="server" Text='<%# Eval("jumlah1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah Maximum" SortExpression="jumlah2"><ItemTemplate><asp:Label ID="_lblJmlMaximum" runat="server" Text='<%# Eval("jumlah2") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("harga") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="_delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="pnlAddNewRow" runat="server">
<table>
<tr><td>Jumlah Minimum</td><td><asp:TextBox ID="txtJmlMinimum" runat="server" /></td></tr>
<tr><td>Jumlah Maximum</td><td><asp:TextBox ID="txtJmlMaximum" runat="server" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="txtHarga" runat="server" /></td></tr>
</table>
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Baris" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
