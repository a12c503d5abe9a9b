<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.PatientBanner" %>
<table class="patientbanner">
<tr><td rowspan="6"><img id="imgPatient" runat="server" alt="" /></td>
<td>Pasien: <asp:Label ID="lblNamaPasien" runat="server" /> (<asp:Label ID="lblJenisKelamin" runat="server" />)</td>
<td>No. RM: <asp:Label ID="lblNoRM" runat="server" /></td>
<td>Tgl. Lahir: <asp:Label ID="lblTglLahir" runat="server" />, <asp:Label ID="lblUmurTahun" runat="server" /> th <asp:Label ID="lblUmurBulan" runat="server" /> bl <asp:Label ID="lblUmurHari" runat="server" /> hr</td></tr>
<tr><td>No. Registrasi: <asp:Label ID="lblRegistrationNo" runat="server" /></td>
<td>Tgl. Registrasi: <asp:Label ID="lblTglRegistrasi" runat="server" /> <asp:Label ID="lblJamRegistrasi" runat="server" /></td>
<td>No. Job Order: <asp:Label ID="lblNoJobOrder" runat="server" /> <asp:Label ID="lblNamaPenunjangMedis" runat="server" /></td></tr>
<tr><td>Dokter: <asp:Label ID="lblNamaDokter" runat="server" /></td>
<td>SMF: <asp:Label ID="lblSMF" runat="server" /></td>
<td>Penjamin: <asp:Label ID="lblPenjamin" runat="server" /></td></tr>
<tr><td>Pengirim: <asp:Label ID="lblPengirim" runat="server" /></td>
<td>Alergi: <asp:Label ID="lblAlergi" runat="server" /></td>
<td>Catatan: <asp:Label ID="lblCatatan" runat="server" /></td></tr>
<tr><td><asp:Panel ID="pnlInfoKelasRawat" runat="server">Kelas: <asp:Label ID="lblNamaKelas" runat="server" /> / <asp:Label ID="lblNamaKelasCharge" runat="server" /></asp:Panel>
<asp:Panel ID="pnlInfoUnitNonInpatient" runat="server">Unit: <asp:Label ID="lblNamaUnit" runat="server" /></asp:Panel></td>
<td><asp:Panel ID="pnlInfoRuangRawat" runat="server">Ruang: <asp:Label ID="lblNamaRuang" runat="server" /> TT <asp:Label ID="lblNoTT" runat="server" />, <asp:Label ID="lblHariRawat" runat="server" /> hari</asp:Panel></td>
<td><asp:Panel ID="pnlJenisKunjungan" runat="server">Kunjungan: <asp:Label ID="lblJenisKunjungan" runat="server" /></asp:Panel>
<asp:Panel ID="pnlTriage" runat="server">Triage</asp:Panel></td></tr>
</table>
