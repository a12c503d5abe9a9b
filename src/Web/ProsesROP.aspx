<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ProsesROP" %>
<!DOCTYPE html>
<html>
<head><title>ProsesROP</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="List" runat="server" />
<asp:DropDownList ID="ddlGudang" runat="server" />
<asp:Button ID="btnProsesROP" runat="server" />
<asp:Button ID="btnHitungReorder" runat="server" />
<asp:Button ID="btnGeneratedPO" runat="server" />
<asp:Label ID="lblTgl" runat="server" />
<asp:Button ID="btnDone" runat="server" />
<asp:Label ID="lblMessage" runat="server" />
<asp:Panel ID="pnlGrid" runat="server" />
<asp:Panel ID="pnlMesage" runat="server" />
</form>
</body>
</html>
