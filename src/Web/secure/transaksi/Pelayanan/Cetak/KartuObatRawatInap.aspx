<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.Cetak.KartuObatRawatInap" %>
<!DOCTYPE html>
<html>
<head><title>Kartu Obat Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Kartu Obat Rawat Inap</h3>
<table>
<tr><td>No. Registrasi</td><td><asp:TextBox ID="txtNoRegistrasi" runat="server" AutoPostBack="true" MaxLength="15" /><asp:LinkButton ID="lbtnNoRegistrasi" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lbtnNamaPasienInfo" runat="server" /></td></tr>
<tr><td>No. Resep</td><td><asp:TextBox ID="txtNoResep" runat="server" MaxLength="15" /><asp:LinkButton ID="lbtnNoResep" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>No. RM</td><td><asp:Label ID="lblNoRm" runat="server" /></td></tr>
<tr><td>Nama Pasien</td><td><asp:Label ID="lbtnNamaPasien" runat="server" /></td></tr>
<tr><td>Jenis Kelamin</td><td><asp:Label ID="lblJenisKelamin" runat="server" /></td></tr>
<tr><td>Alamat</td><td><asp:Label ID="lbtnAlamat" runat="server" /> Telp. <asp:Label ID="lblTelp" runat="server" /></td></tr>
<tr><td>Tgl. Lahir</td><td><asp:Label ID="lbtnTglLahir" runat="server" /></td></tr>
<tr><td>Ruang</td><td><asp:Label ID="lblKdRuang" runat="server" /> <asp:Label ID="lblNmRuang" runat="server" /> Tempat Tidur <asp:Label ID="lblNoTT" runat="server" /></td></tr>
<tr><td>Kelas</td><td><asp:Label ID="lblKdKelas" runat="server" /> <asp:Label ID="lblNmKelas" runat="server" /> <asp:Label ID="lblKdJTKelas" runat="server" /></td></tr>
<tr><td>Charge</td><td><asp:Label ID="lblKdCharge" runat="server" /> <asp:Label ID="lblNmCharge" runat="server" /></td></tr>
<tr><td>Tipe Pembayaran</td><td><asp:Label ID="lblKdTipeP" runat="server" /> <asp:Label ID="lblNmTipeP" runat="server" /></td></tr>
<tr><td>Dokter</td><td><asp:Label ID="lblKodeDokter" runat="server" /> <asp:Label ID="lblNmDokter" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlinstansi" runat="server">
Perusahaan <asp:Label ID="lblKodePerusahaan" runat="server" /> <asp:Label ID="lblNmPerusahaan" runat="server" />
</asp:Panel>
<asp:Button ID="btnCetak" runat="server" Text="Cetak" />
</form>
</body>
</html>
