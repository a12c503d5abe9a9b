<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.salinpesanan" %>
<!DOCTYPE html>
<html>
<head><title>salinpesanan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblKodeSupplier" runat="server" />
<asp:Label ID="lblNamaSupplier" runat="server" />
<asp:DataGrid ID="gridSalinPesanan" runat="server" />
</form>
</body>
</html>
