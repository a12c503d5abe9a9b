<%@ Page Language="vb" AutoEventWireup="false" Inherits="UIControlHelper.frmAutoCompleteServerModeCSFR" %>
<!DOCTYPE html>
<html>
<head><title>Auto Complete</title></head>
<body>
<form id="Form1" runat="server">
<asp:TextBox ID="txtSearchView" runat="server" />
</form>
</body>
</html>
