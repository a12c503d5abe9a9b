<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.KonfirmasiVoid" %>
<!DOCTYPE html>
<html>
<head><title>Konfirmasi Pembatalan</title></head>
<body>
<form id="form1" runat="server">
<h4>Konfirmasi Pembatalan</h4>
<p>Semua pembayaran resep ini yang belum dibatalkan akan dibatalkan.</p>
</form>
</body>
</html>
