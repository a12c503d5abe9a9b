<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.ReOrderPermintaanPemb.reorderpo_StatisDinamis" %>
<!DOCTYPE html>
<html>
<head><title>Reorder Permintaan Pembelian</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Reorder Permintaan Pembelian</h3>
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudang" runat="server" AutoPostBack="true" /> Lokasi <asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Group</td><td><asp:DropDownList ID="ddlGroup" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Proses ROP</td><td><asp:DropDownList ID="ddlprosesROP" runat="server"><asp:ListItem Value="Statis">Statis</asp:ListItem><asp:ListItem Value="Dinamis">Dinamis</asp:ListItem><asp:ListItem Value="Semua">Semua</asp:ListItem></asp:DropDownList></td></tr>
</table>
<asp:Button ID="btnHitungReorder" runat="server" Text="Hitung Reorder" />
<asp:Button ID="btnGeneratedPO" runat="server" Text="Buat Permintaan Pembelian" />
<asp:Button ID="btnReset" runat="server" Text="Reset" />
<asp:Button ID="btnCetak" runat="server" Text="Cetak" />
Cari <asp:TextBox ID="txtfilter" runat="server" />
<asp:Panel ID="List" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlMesage" runat="server">
<asp:Label ID="lblMessage" runat="server" /><br />
<asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
