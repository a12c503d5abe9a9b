<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.VerifikasiResepRI.InfoRetur" %>
<!DOCTYPE html>
<html>
<head><title>Info Retur Resep Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Info Retur Resep Rawat Inap</h3>
No. Retur <asp:TextBox ID="txtNoRetur" runat="server" ReadOnly="true" /> <asp:Label ID="lblNama" runat="server" />
<asp:DataGrid ID="gridReturResep" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode" SortExpression="kdbarang" />
<asp:BoundColumn DataField="qtysatuan" HeaderText="Jumlah" SortExpression="qtysatuan" />
<asp:BoundColumn DataField="jumlah" HeaderText="Nilai" SortExpression="jumlah" />
<asp:BoundColumn DataField="subtotal" HeaderText="Subtotal" SortExpression="subtotal" />
</Columns>
</asp:DataGrid>
Total <asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" />
</form>
</body>
</html>
