<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.Login" %>
<!DOCTYPE html>
<html>
<head><title>DRAVANIX - Login</title></head>
<body>
<form id="form1" runat="server">
<h3>DRAVANIX</h3>
User ID: <asp:TextBox ID="txtUserID" runat="server" />
<asp:Button ID="btnLogin" runat="server" Text="Login" />
<br /><asp:Label ID="lblMessage" runat="server" ForeColor="Red" />
</form>
</body>
</html>
