<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.konfirmasiPiutang_Incl" %>
<!DOCTYPE html>
<html>
<head><title>Konfirmasi Piutang</title></head>
<body>
<h4>Konfirmasi Piutang</h4>
<p>Pembayaran kurang dari tagihan. Sisa tagihan pasien dan instansi dicatat sebagai piutang.</p>
</body>
</html>
