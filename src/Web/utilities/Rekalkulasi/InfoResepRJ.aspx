<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.utilities.Rekalkulasi.InfoResepRJ" %>
<!DOCTYPE html>
<html>
<head><title>Info Resep Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Info Resep Rawat Jalan</h3>
No. Resep <asp:TextBox ID="txtNoResep" runat="server" ReadOnly="true" /> <asp:Label ID="lblNama" runat="server" />
<asp:DataGrid ID="gridResep" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode" SortExpression="kdbarang" />
<asp:BoundColumn DataField="hasil" HeaderText="Jumlah" SortExpression="hasil" />
<asp:BoundColumn DataField="hargajual" HeaderText="Harga" SortExpression="hargajual" />
<asp:BoundColumn DataField="subtotal" HeaderText="Subtotal" SortExpression="subtotal" />
</Columns>
</asp:DataGrid>
Total <asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" />
</form>
</body>
</html>
