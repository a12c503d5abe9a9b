<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.InformasiHargaBeliItem" %>
<!DOCTYPE html>
<html>
<head><title>InformasiHargaBeliItem</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lbtnKodeItem" runat="server" />
<asp:TextBox ID="txtKodeItem" runat="server" />
<asp:Label ID="txtNamaItem" runat="server" />
<asp:DataGrid ID="gridInformasiHarga" runat="server" />
</form>
</body>
</html>
