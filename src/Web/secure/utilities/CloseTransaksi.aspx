<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.CloseTransaksi" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Tutup Transaksi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Tutup Transaksi</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>Transaksi</td><td><asp:TextBox ID="txtTransaksi" runat="server" AutoPostBack="true" MaxLength="10" /><asp:LinkButton ID="lbtnTransaksi" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblNmTransaksi" runat="server" /></td></tr>
<tr><td>Tanggal Proses</td><td><uc:calendarModule2 ID="calProses" runat="server" /></td></tr>
</table>
<asp:Button ID="btnProses" runat="server" Text="Proses" />
<asp:Button ID="btnUnProses" runat="server" Text="Batal Proses" />
<br /><asp:Label ID="lblMessage" runat="server" />
</asp:Panel>
</form>
</body>
</html>
