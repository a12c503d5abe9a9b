<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.MasterItem.KontrakSupplierItem" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Kontrak Pembelian Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="frmKontrakPembelian" runat="server">
<h3>Kontrak Pembelian Item</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<p>Item: <asp:Label ID="lblKodeBarang" runat="server" /> <asp:Label ID="lblNamaBarang" runat="server" /></p>
<asp:DataGrid ID="gridKontrakPembelian" runat="server" AutoGenerateColumns="false" DataKeyField="ID">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Supplier</HeaderTemplate>
<ItemTemplate><%# Eval("kdSupplier") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Mulai"><ItemTemplate><%# Eval("tglMulai", "{0:dd-MM-yyyy}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Akhir"><ItemTemplate><%# Eval("tglAkhir", "{0:dd-MM-yyyy}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nilai Kontrak"><ItemTemplate><%# Eval("nilaiKontrak", "{0:#,##0.00}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon Tunai"><ItemTemplate><%# Eval("diskonTunai", "{0:#,##0.00}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="__edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:LinkButton ID="_lbtnDelete" runat="server" CommandName="__delete" CausesValidation="false">Hapus</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelPemesananAddNewRow" runat="server">
<asp:Label ID="lblID" runat="server" Visible="false" />
<table>
<tr><td>Tgl. Mulai</td><td><uc:calendarModule2 ID="calTglMulai" runat="server" /></td></tr>
<tr><td>Tgl. Akhir</td><td><uc:calendarModule2 ID="calTglAkhir" runat="server" /></td></tr>
<tr><td>Supplier</td><td><asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnSupplier" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="txtNamaSupplier" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Nilai Kontrak</td><td><asp:TextBox ID="txtNilaiKontrak" runat="server" /></td></tr>
<tr><td>Diskon Tunai</td><td><asp:TextBox ID="txtDiskonTunai" runat="server" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKontrakPembelian_AddNewRow_txtKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Kode supplier harus diisi" Display="Dynamic" />
<asp:Button ID="btnSave" runat="server" Text="Simpan" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
