<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.searchresults2" %>
<!DOCTYPE html>
<html>
<head><title>Pencarian</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server" defaultbutton="linkApplyFilterDlg">
Cari <asp:DropDownList ID="listFieldDlg" runat="server" />
<asp:TextBox ID="txtFilterValueDlg" runat="server" />
<asp:Panel ID="filterPanel" runat="server" style="display:inline">
<asp:LinkButton ID="linkApplyFilterDlg" runat="server" Text="Cari" />
<asp:Label ID="lblInfoInfoLebih" runat="server" />
</asp:Panel>
<asp:Panel ID="dialogPanel" runat="server" style="display:inline">
<asp:Button ID="btnApplyFilterDlg" runat="server" Text="Cari" />
</asp:Panel>
<asp:Panel ID="pnlTooManyResults" runat="server">
Hasil pencarian terlalu banyak: isi nilai yang lebih tepat.
<asp:ImageButton ID="ibtnBack" runat="server" AlternateText="Kembali" />
</asp:Panel>
<asp:Panel ID="SearchResultPanel" runat="server">
<asp:Label ID="lblInfo" runat="server" />
<asp:DataGrid ID="gridSearchResult" runat="server" CellPadding="3" ItemStyle-BackColor="#EEEEEE" AlternatingItemStyle-BackColor="#DDDDDD" HeaderStyle-Font-Bold="true" />
</asp:Panel>
<asp:Button ID="CancelButton" runat="server" Text="Batal" UseSubmitBehavior="false" OnClientClick="window.close(); return false;" />
</form>
</body>
</html>
