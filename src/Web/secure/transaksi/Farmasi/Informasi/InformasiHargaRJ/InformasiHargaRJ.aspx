<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Informasi.InformasiHargaRJ.InformasiHargaRJ" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Harga Rawat Jalan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Informasi Harga Rawat Jalan</h3>
<table>
<tr><td>Kelas</td><td><asp:DropDownList ID="ddlKelas" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Kode Item</td><td><asp:TextBox ID="txtKodeItem" runat="server" AutoPostBack="true" MaxLength="20" /><asp:LinkButton ID="lbtnKodeItem" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="txtNamaItem" runat="server" /></td></tr>
<tr><td>Satuan</td><td><asp:TextBox ID="txtSatuan" runat="server" ReadOnly="true" /></td></tr>
<tr><td>HNA + PPN</td><td><asp:TextBox ID="txtHna" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Rawat Jalan</td><td><asp:TextBox ID="txtRJ" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="gridInformasiHarga" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="kode" HeaderText="Kode" SortExpression="kode" />
<asp:BoundColumn DataField="nama" HeaderText="Nama Item" SortExpression="nama" />
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" SortExpression="satuan" />
<asp:BoundColumn DataField="hna+ppn" HeaderText="HNA + PPN" />
<asp:BoundColumn DataField="Rawat Jalan" HeaderText="Rawat Jalan" DataFormatString="{0:#,##0.00}" SortExpression="Rawat Jalan" />
</Columns>
</asp:DataGrid>
<asp:Button ID="btnCountHpr" runat="server" Text="Hitung HPR" CausesValidation="false" />
</form>
</body>
</html>
