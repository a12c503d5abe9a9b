<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.ReOrderDist.reorderdistribusi" %>
<!DOCTYPE html>
<html>
<head><title>Reorder Distribusi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Reorder Distribusi</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Dari Gudang</td><td><asp:DropDownList ID="ddlDariGudang" runat="server" AutoPostBack="true" /> Lokasi <asp:DropDownList ID="ddlDariLokasi" runat="server" /></td></tr>
<tr><td>Ke Gudang</td><td><asp:DropDownList ID="ddlKeGudang" runat="server" AutoPostBack="true" /> Lokasi <asp:DropDownList ID="ddlKeLokasi" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Proses ROP</td><td><asp:DropDownList ID="ddlprosesROP" runat="server"><asp:ListItem Value="Statis">Statis</asp:ListItem><asp:ListItem Value="Dinamis">Dinamis</asp:ListItem></asp:DropDownList></td></tr>
</table>
<asp:Button ID="btnHitungReorder" runat="server" Text="Hitung Reorder" />
<asp:Button ID="btnGenDistribusi" runat="server" Text="Buat Distribusi" />
<asp:Button ID="btnCetak" runat="server" Text="Cetak" />
<asp:Panel ID="List" runat="server">
<asp:Panel ID="SectionPanel" runat="server">
<asp:DataGrid ID="grdRODistribusi" runat="server" AutoGenerateColumns="false" AllowSorting="true" DataKeyField="kdbarang">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode" SortExpression="kdbarang" />
<asp:TemplateColumn HeaderText="Nama Barang" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuanKcl" runat="server" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Saldo" SortExpression="saldo"><ItemTemplate><asp:Label ID="_lblSaldo" runat="server" Text='<%# Eval("saldo") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Rata-rata"><ItemTemplate><asp:Label ID="_lblavg" runat="server" Text='<%# Eval("rata2") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Min"><ItemTemplate><asp:Label ID="_lblRodmin" runat="server" Text='<%# Eval("rodmin") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Max"><ItemTemplate><asp:Label ID="_lblRodmax" runat="server" Text='<%# Eval("rodmax") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="ROP"><ItemTemplate><asp:Label ID="_lblRop" runat="server" Text='<%# Eval("rop") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah"><ItemTemplate><asp:TextBox ID="_txtQtyPesan" runat="server" Columns="6" Text='<%# Eval("qtypesan") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" />
</asp:Panel>
</asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlMesage" runat="server">
<asp:Label ID="lblMessage" runat="server" /><br />
<asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
