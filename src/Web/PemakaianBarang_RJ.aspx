<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.PemakaianBarang_RJ" %>
<!DOCTYPE html>
<html>
<head><title>Pemakaian Barang Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Pemakaian Barang Rawat Jalan</h3>
<table>
<tr><td>No. Registrasi</td><td><asp:Label ID="lblNomorRegistrasi" runat="server" /></td><td>No. RM</td><td><asp:Label ID="lblNomorRM" runat="server" /></td></tr>
<tr><td>Nama Pasien</td><td><asp:Label ID="lblNamaPasien" runat="server" /></td><td>No. Transaksi</td><td><asp:Label ID="lblNomorTransaksi" runat="server" /></td></tr>
<tr><td>Poli</td><td colspan="3"><asp:Label ID="lblNamaPoli" runat="server" /></td></tr>
</table>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelPemakaianBarang" runat="server" />
<asp:Panel ID="panelAddNewRow" runat="server">
<b><asp:Label ID="AddNewRowHeaderCaption" runat="server" /></b>
<asp:TextBox ID="AddNewRow_txtID" runat="server" Visible="false" />
<table>
<tr><td><asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td><td><asp:TextBox ID="AddNewRow_txtKodeBarang" runat="server" AutoPostBack="true" MaxLength="10" /></td></tr>
<tr><td>Nama Barang</td><td><asp:TextBox ID="AddNewRow_txtNamaBarang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="AddNewRow_txtQty" runat="server" /> <asp:DropDownList ID="AddNewRow_ddlSatuan" runat="server" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="AddNewRow_txtKodeBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtNamaBarang" runat="server" ControlToValidate="AddNewRow_txtNamaBarang" ErrorMessage="Barang tidak dikenal" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtQty" runat="server" ControlToValidate="AddNewRow_txtQty" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="btnDelete" runat="server" Text="Hapus" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:Button ID="btnPosting" runat="server" Text="Posting" Visible="false" CausesValidation="false" />
</form>
</body>
</html>
