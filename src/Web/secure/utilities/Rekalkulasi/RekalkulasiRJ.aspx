<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.Rekalkulasi.RekalkulasiRJ" %>
<!DOCTYPE html>
<html>
<head><title>Rekalkulasi Resep Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Rekalkulasi Resep Rawat Jalan</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>No. Registrasi</td><td><asp:TextBox ID="txtNoRegistrasi" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lBtnNoRegistrasi" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>No. RM</td><td><asp:TextBox ID="txtNoRekamMedis" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Nama</td><td><asp:TextBox ID="txtNamaPasien" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Jenis Kelamin</td><td><asp:TextBox ID="txtJenisKelamin" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Tgl. Lahir</td><td><asp:TextBox ID="txtTanggalLahir" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Umur</td><td><asp:TextBox ID="txtUmur" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Tgl. Registrasi</td><td><asp:TextBox ID="txtTanggalReg" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Poliklinik</td><td><asp:TextBox ID="txtKodePoliklinik" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Nama Poliklinik</td><td><asp:TextBox ID="txtNamaPoliklinik" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Penjamin</td><td><asp:TextBox ID="txtKdJMBayar" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Nama Penjamin</td><td><asp:TextBox ID="txtNamaPenjaminBayar" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:DataGrid ID="gridResep" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Resep" SortExpression="noresep"><ItemTemplate><asp:Label ID="_lblNoResep" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="tglresep" HeaderText="Tanggal" SortExpression="tglresep" DataFormatString="{0:dd-MM-yyyy}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="__lbtnResepDt" runat="server" CommandName="__ResepDt" CausesValidation="false">Detail</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnProses" runat="server" Text="Proses Rekalkulasi" />
<asp:Label ID="lblKeterangan" runat="server" Text="Rekalkulasi selesai." />
<asp:Label ID="lblMessage" runat="server" />
</asp:Panel>
</form>
</body>
</html>
