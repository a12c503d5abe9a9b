<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.PermintaanBarang_Header" %>
<%-- The header piece of Web/Permintaan/PermintaanBarang.aspx, on its own: no behaviour. --%>
<!DOCTYPE html>
<html>
<head><title>Permintaan Barang - Header</title></head>
<body>
<form id="Form1" runat="server">
<table>
<tr><td>No. Bukti</td><td><asp:TextBox ID="txtNoBukti" runat="server" MaxLength="10" /></td><td>Tanggal</td><td><asp:TextBox ID="txtTglMinta" runat="server" MaxLength="10" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtKodeGudang" runat="server" MaxLength="5" /></td><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Bagian</td><td><asp:DropDownList ID="ddlPemakai" runat="server" /></td><td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
