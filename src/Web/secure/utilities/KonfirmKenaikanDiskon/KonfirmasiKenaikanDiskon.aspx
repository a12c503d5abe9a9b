<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.KonfirmKenaikanDiskon.KonfirmasiKenaikanDiskon" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Konfirmasi Kenaikan Diskon</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Konfirmasi Kenaikan Diskon</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:DataGrid ID="gridMaintSP" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier" SortExpression="kdsupplier"><ItemTemplate><asp:Label ID="_lblKdSupplier" runat="server" Text='<%# Eval("kdsupplier") %>' /> <%# Eval("nmsupplier") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdbarang") %>' /> <%# Eval("nmbarang") %></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="diskonlama" HeaderText="Diskon Lama (%)" SortExpression="diskonlama" />
<asp:TemplateColumn HeaderText="Diskon Baru (%)" SortExpression="diskonterima"><ItemTemplate><asp:Label ID="_lblDiskonTerima" runat="server" Text='<%# Eval("diskonterima") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
