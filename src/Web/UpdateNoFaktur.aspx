<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.UpdateNoFaktur" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Update No. Faktur</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Update No. Faktur Penerimaan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<table>
<tr><td>No. Penerimaan</td><td><asp:TextBox ID="txtNoBPB" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvInstansi" runat="server" ControlToValidate="txtNoBPB" ErrorMessage="No. Penerimaan harus diisi" Display="Dynamic" /></td></tr>
<tr><td>Supplier</td><td><asp:TextBox ID="txtKdSupplier" runat="server" ReadOnly="true" />
<asp:TextBox ID="txtNmSupplier" runat="server" ReadOnly="true" /></td></tr>
<tr><td>No. Faktur</td><td><asp:TextBox ID="txtNoFaktur" runat="server" MaxLength="20" /></td></tr>
</table>
</form>
</body>
</html>
