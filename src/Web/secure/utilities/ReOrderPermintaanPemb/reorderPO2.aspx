<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.ReOrderPermintaanPemb.reorderPO2" %>
<!DOCTYPE html>
<html>
<head><title>Reorder Pemesanan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Reorder Pemesanan Barang</h3>
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudang" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:Button ID="btnHitungReorder" runat="server" Text="Hitung Reorder" />
<asp:Button ID="btnProsesROP" runat="server" Text="Proses ROP" />
<asp:Button ID="btnGeneratedPO" runat="server" Text="Buat PO" />
<asp:Panel ID="List" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlMesage" runat="server">
<asp:Label ID="lblMessage" runat="server" /><br />
<asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
