<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Informasi.InformasiItem.InformasiItem" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Informasi Item</h3>
<table>
<tr><td>Gudang</td><td><asp:TextBox ID="txtKdGudangA" runat="server" AutoPostBack="true" MaxLength="5" /><asp:LinkButton ID="lbtnGudangA" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblKdGudangA" runat="server" ReadOnly="true" /></td>
<td>s/d</td><td><asp:TextBox ID="txtKdGudangB" runat="server" AutoPostBack="true" MaxLength="5" /><asp:LinkButton ID="lbtnGudangB" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblKdGudangB" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiA" runat="server" AutoPostBack="true" /></td>
<td>s/d</td><td><asp:DropDownList ID="ddlLokasiB" runat="server" /></td></tr>
<tr><td>Item</td><td><asp:TextBox ID="txtKdBarangA" runat="server" AutoPostBack="true" MaxLength="20" /><asp:LinkButton ID="lbtnBarangA" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblKdBarangA" runat="server" ReadOnly="true" /></td>
<td>s/d</td><td><asp:TextBox ID="txtKdBarangB" runat="server" AutoPostBack="true" MaxLength="20" /><asp:LinkButton ID="lbtnBarangB" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblKdBarangB" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kelas Terapi</td><td colspan="3"><asp:TextBox ID="txtKodeTherapi" runat="server" AutoPostBack="true" MaxLength="10" /><asp:LinkButton ID="lbtnTherapi" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="lblNamaTherapi" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Zat Aktif</td><td colspan="3"><asp:TextBox ID="txtKodeZatAktif" runat="server" AutoPostBack="true" MaxLength="10" /><asp:LinkButton ID="lbtnKodeZatAktif" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="txtNamaZatAktif" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnQuery" runat="server" Text="Tampilkan" />
<asp:DataGrid ID="gridInformasiItem" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="kdgudang" HeaderText="Gudang" SortExpression="kdgudang" />
<asp:BoundColumn DataField="kdlokasi" HeaderText="Lokasi" SortExpression="kdlokasi" />
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Item" SortExpression="kdbarang" />
<asp:BoundColumn DataField="nmdesc1" HeaderText="Nama Item" SortExpression="nmdesc1" />
<asp:BoundColumn DataField="satuankc" HeaderText="Satuan" />
<asp:BoundColumn DataField="saldo" HeaderText="Saldo" SortExpression="saldo" DataFormatString="{0:#,##0.##}" />
<asp:BoundColumn DataField="hargastock" HeaderText="HPR" SortExpression="hargastock" DataFormatString="{0:#,##0.00}" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
