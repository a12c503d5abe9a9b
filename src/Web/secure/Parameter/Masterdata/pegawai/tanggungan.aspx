<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.Parameter.Masterdata.pegawai.Tanggungan" %>
<!DOCTYPE html>
<html>
<head><title>Tanggungan Pegawai</title></head>
<body>
<form id="Form1" runat="server">
<h3>Tanggungan Pegawai</h3>
<table>
<tr><td>No. Pegawai</td><td><asp:TextBox ID="txtNoPegawai" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmPegawai" runat="server" ReadOnly="true" />
<asp:TextBox ID="txtGelarDpn" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtGelarBlkg" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Golongan</td><td><asp:TextBox ID="txtKdGolongan" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmGolongan" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Jabatan</td><td><asp:TextBox ID="txtKdJabatan" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmJabatan" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Direktorat</td><td><asp:TextBox ID="txtKdDirektorat" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmDirektorat" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Bagian</td><td><asp:TextBox ID="txtKdBagian" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmBagian" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kelas</td><td><asp:TextBox ID="txtKodeKelas" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNamaKelas" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Panel ID="panelDetilGrid" runat="server">
<asp:DataGrid ID="grdDetil" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="nama" HeaderText="Nama" />
<asp:BoundColumn DataField="hubungan" HeaderText="Hubungan" />
<asp:BoundColumn DataField="tgllahir" HeaderText="Tgl. Lahir" DataFormatString="{0:dd-MM-yyyy}" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
