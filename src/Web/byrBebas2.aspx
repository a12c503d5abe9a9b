<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.byrBebas2" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Pembayaran Penjualan Bebas</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:Panel ID="pnlBanner" runat="server"><h3>Pembayaran Penjualan Bebas</h3></asp:Panel>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlBatal" runat="server"><b>PEMBAYARAN INI SUDAH DIBATALKAN</b></asp:Panel>
<asp:Panel ID="pnlData" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoBayar" runat="server" Text="No. Bayar" /></td><td><asp:TextBox ID="txtNobayar" runat="server" AutoPostBack="true" /></td>
    <td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" /></td>
    <td>Jam</td><td><asp:TextBox ID="txtJam" runat="server" /></td>
    <td>Shift</td><td><asp:DropDownList ID="ddlShift" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnNoResep" runat="server" Text="No. Resep" /></td><td><asp:TextBox ID="txtNoResep" runat="server" AutoPostBack="true" /></td>
    <td>Jenis Resep</td><td><asp:TextBox ID="txtJnResep" runat="server" ReadOnly="true" /></td>
    <td>Tipe Pasien</td><td><asp:TextBox ID="txtTipePasien" runat="server" ReadOnly="true" /></td>
    <td>Nama</td><td><asp:TextBox ID="txtNama" runat="server" ReadOnly="true" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkPiutang" runat="server" Text="Piutang" AutoPostBack="true" /></td>
    <td><asp:LinkButton ID="lbtnKdPerusahaan" runat="server" Text="Perusahaan" /></td><td><asp:TextBox ID="txtKdPerusahaan" runat="server" AutoPostBack="true" /></td>
    <td colspan="2"><asp:Label ID="lblNmPerusahaan" runat="server" /></td>
    <td>Coverage Limit</td><td><asp:TextBox ID="txtCoverageLimit" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Tagihan Pasien</td><td><asp:TextBox ID="txtTotalAwalPasien" runat="server" ReadOnly="true" /></td>
    <td>Tagihan Instansi</td><td><asp:TextBox ID="txtTotalAwalInstansi" runat="server" ReadOnly="true" /></td>
    <td>Total Tagihan</td><td><asp:TextBox ID="txtTotalTagihan" runat="server" ReadOnly="true" /></td>
    <td><asp:Button ID="lBtnUpdatePenjamin" runat="server" Text="Ubah Penjamin" /></td><td></td></tr>
<tr><td>Tagihan Awal Pasien</td><td><asp:TextBox ID="txtTAPasien" runat="server" ReadOnly="true" /></td>
    <td>Tagihan Awal Instansi</td><td><asp:TextBox ID="txtTAInstansi" runat="server" ReadOnly="true" /></td>
    <td>Dibayar Pasien</td><td><asp:TextBox ID="txtBayarPasien" runat="server" ReadOnly="true" /></td>
    <td>Dibayar Instansi</td><td><asp:TextBox ID="txtBayarInstansi" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Sisa Pasien</td><td><asp:TextBox ID="txtSisaPasien" runat="server" ReadOnly="true" /><asp:TextBox ID="txtTPasienValue" runat="server" Visible="false" /></td>
    <td>Sisa Instansi</td><td><asp:TextBox ID="txtSisaInstansi" runat="server" ReadOnly="true" /><asp:TextBox ID="txtTInstansiValue" runat="server" Visible="false" /></td>
    <td>Total Pasien</td><td><asp:TextBox ID="txtTotalPasien" runat="server" ReadOnly="true" /></td>
    <td>Total Instansi</td><td><asp:TextBox ID="txtTotalInstansi" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon %</td><td><asp:TextBox ID="txtPDiskon" runat="server" /></td>
    <td>Diskon</td><td><asp:TextBox ID="txtDiskon" runat="server" /></td>
    <td>Pembulatan</td><td><asp:TextBox ID="txtPembayaranPasien_NominalPembulatan" runat="server" /></td>
    <td>Bayar Pasien</td><td><asp:TextBox ID="txtPembayaranPasien_Akhir" runat="server" /></td></tr>
<tr><td>Bayar Instansi</td><td><asp:TextBox ID="txtPembayaranInstansi_Akhir" runat="server" ReadOnly="true" /></td>
    <td colspan="6"><asp:LinkButton ID="lBtnHitungPlafon" runat="server" Text="Hitung Plafon" /> <asp:TextBox ID="txtPlafon" runat="server" /> <asp:LinkButton ID="Linkbutton1" runat="server" Text="" /></td></tr>
</table>
<asp:Panel ID="pnlTunai" runat="server">
Tunai <asp:TextBox ID="txtTotalPembayaranCash" runat="server" /> Kembali <asp:TextBox ID="txtTotalKembalian" runat="server" />
</asp:Panel>
<asp:Panel ID="panelPembayaranKartu" runat="server">
<asp:Panel ID="creditCardDiv" runat="server">
Kartu 1 <asp:DropDownList ID="listJenisKartu1" runat="server" /> <asp:DropDownList ID="listBank1" runat="server" /> No. <asp:TextBox ID="txtNomorKartu1" runat="server" /> Tgl <asp:TextBox ID="txtTglKartu1" runat="server" /> Jumlah <asp:TextBox ID="txtTotalBayarKartu1" runat="server" /> Fee <asp:TextBox ID="txtFeeKartu1" runat="server" /><br />
Kartu 2 <asp:DropDownList ID="listJenisKartu2" runat="server" /> <asp:DropDownList ID="listBank2" runat="server" /> No. <asp:TextBox ID="txtNomorKartu2" runat="server" /> Tgl <asp:TextBox ID="txtTglKartu2" runat="server" /> Jumlah <asp:TextBox ID="txtTotalBayarKartu2" runat="server" /> Fee <asp:TextBox ID="txtFeeKartu2" runat="server" /><br />
Kartu 3 <asp:DropDownList ID="listJenisKartu3" runat="server" /> <asp:DropDownList ID="listBank3" runat="server" /> No. <asp:TextBox ID="txtNomorKartu3" runat="server" /> Tgl <asp:TextBox ID="txtTglKartu3" runat="server" /> Jumlah <asp:TextBox ID="txtTotalBayarKartu3" runat="server" /> Fee <asp:TextBox ID="txtFeeKartu3" runat="server" />
</asp:Panel>
</asp:Panel>
<asp:Panel ID="panelPembayaranKartu2" runat="server">
<asp:Panel ID="debitCardDiv" runat="server">
Debit <asp:DropDownList ID="listBank4" runat="server" /> No. <asp:TextBox ID="txtNomorKartu4" runat="server" /> Jumlah <asp:TextBox ID="txtTotalBayarKartu4" runat="server" /> Fee <asp:TextBox ID="txtFeeKartu4" runat="server" />
</asp:Panel>
</asp:Panel>
<asp:Panel ID="panelPembayaranVoucher" runat="server">
Voucher <asp:TextBox ID="txtTotalBayarVoucher" runat="server" /> <asp:TextBox ID="txtTotalBayarVoucher1" runat="server" /> Gratis Voucher <asp:TextBox ID="txtGratisVoucher" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlPiutang" runat="server" />
Keterangan <asp:TextBox ID="txtKeterangan" runat="server" /> Pembayar <asp:TextBox ID="txtPembayar" runat="server" />
Kasir <asp:TextBox ID="lblNamaKasir" runat="server" ReadOnly="true" /> <asp:TextBox ID="lblTglUpdate" runat="server" ReadOnly="true" />
<p><asp:LinkButton ID="LbtnCetak" runat="server" Text="Cetak Kwitansi" />
<asp:Button ID="PrintKwitansiDet" runat="server" Text="Kwitansi Detil" /> <asp:Button ID="PrintKwitansiDeteng" runat="server" Text="Kwitansi Detil (Eng)" />
<asp:Button ID="lBtnRePrintKwitansiDet" runat="server" Text="Cetak Ulang Kwitansi" /> <asp:Button ID="lBtnRePrintKwitansiDetE" runat="server" Text="Cetak Ulang Kwitansi (Eng)" /></p>
<asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="CetakKuitansi" Selected="True">Kuitansi</asp:ListItem>
<asp:ListItem Value="CetakKuitansi-En">Kuitansi (Eng)</asp:ListItem>
</asp:RadioButtonList>
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" />
</asp:Panel>
<asp:Panel ID="pnlKonfirmasiPiutang" runat="server">
<h4>Konfirmasi Piutang</h4>
Pembayaran kurang dari tagihan. Sisa dicatat sebagai piutang:<br />
Piutang Pasien <asp:TextBox ID="txtPiutangPasien" runat="server" ReadOnly="true" />
Piutang Instansi <asp:TextBox ID="txtPiutangInstansi" runat="server" ReadOnly="true" /><br />
<asp:Button ID="btnYesPiutang" runat="server" Text="Ya, simpan sebagai piutang" /> <asp:Button ID="btnCancelPiutang" runat="server" Text="Batal" />
</asp:Panel>
<asp:Panel ID="pnlVoid" runat="server">
<h4>Konfirmasi Pembatalan</h4>
Pembayaran berikut akan dibatalkan:
<asp:TextBox ID="txtVoid_nobayar" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtVoid_nobayar1" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtVoid_nobayar2" runat="server" ReadOnly="true" /><br />
<asp:Button ID="btnYesVoid" runat="server" Text="Ya, batalkan" /> <asp:Button ID="btnCancelVoid" runat="server" Text="Tidak" />
</asp:Panel>
</form>
</body>
</html>
