<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.InfoKeteranganPermintaan" %>
<!DOCTYPE html>
<html>
<head><title>Keterangan Permintaan</title></head>
<body>
<form id="Form1" runat="server">
<h3>Keterangan Permintaan</h3>
<table>
<tr><td>No. Permintaan</td><td><asp:TextBox ID="txtNoPermintaan" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" TextMode="MultiLine" Rows="4" Columns="50" ReadOnly="true" /></td></tr>
</table>
</form>
</body>
</html>
