<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ProsesROP" %>
<!DOCTYPE html>
<html>
<head><title>Proses ROP</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Proses ROP dan Pemesanan dari Pemakaian</h3>
<asp:Panel ID="pnlGrid" runat="server">
Tanggal <asp:Label ID="lblTgl" runat="server" />
Gudang <asp:DropDownList ID="ddlGudang" runat="server" AutoPostBack="true" />
<asp:Button ID="btnProsesROP" runat="server" Text="Proses ROP" />
<asp:Button ID="btnHitungReorder" runat="server" Text="Hitung Reorder" />
<asp:Panel ID="List" runat="server" />
<asp:Button ID="btnGeneratedPO" runat="server" Text="Buat PO" />
</asp:Panel>
<asp:Panel ID="pnlMesage" runat="server">
<asp:Label ID="lblMessage" runat="server" />
<br /><asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
