<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.KonfirmKenaikanHarga.KonfirmasiKenaikanHarga" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Konfirmasi Kenaikan Harga</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Konfirmasi Kenaikan Harga</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:DataGrid ID="gridMaintSP" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdbarang") %>' /> <%# Eval("nmbarang") %></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="hargalama" HeaderText="Harga Lama" SortExpression="hargalama" />
<asp:TemplateColumn HeaderText="Harga Baru" SortExpression="hargaterima"><ItemTemplate><asp:Label ID="_lblHargaTerima" runat="server" Text='<%# Eval("hargaterima") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
