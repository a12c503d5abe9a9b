<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.ReOrderSR.ReOrderSR" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Reorder Permintaan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Reorder Permintaan Barang</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" Visible="false" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlGrid" runat="server">
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudang" runat="server" AutoPostBack="true" /> Lokasi <asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Pemakai</td><td><asp:DropDownList ID="ddlPemakai" runat="server" /></td></tr>
<tr><td>Deskripsi</td><td><asp:DropDownList ID="ddlDeskripsi" runat="server" /></td></tr>
<tr><td>Proses ROP</td><td><asp:DropDownList ID="ddlprosesROP" runat="server"><asp:ListItem Value="Statis">Statis</asp:ListItem><asp:ListItem Value="Dinamis">Dinamis</asp:ListItem></asp:DropDownList></td></tr>
</table>
<asp:Button ID="btnHitungReorder" runat="server" Text="Hitung Reorder" />
<asp:Button ID="btnGenSR" runat="server" Text="Buat Permintaan" />
<asp:Button ID="btnCetak" runat="server" Text="Cetak" />
<asp:Panel ID="List" runat="server">
<asp:Panel ID="SectionPanel" runat="server">
<asp:DataGrid ID="grdROP" runat="server" AutoGenerateColumns="false" AllowSorting="true" DataKeyField="kdbarang">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode" SortExpression="kdbarang" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Barang" SortExpression="nmbarang" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuanKcl" runat="server" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="saldo" HeaderText="Saldo" SortExpression="saldo" />
<asp:BoundColumn DataField="rop" HeaderText="ROP" SortExpression="rop" />
<asp:TemplateColumn HeaderText="Jumlah"><ItemTemplate><asp:TextBox ID="_txtQtyMinta" runat="server" Columns="6" Text='<%# Eval("qtypesan") %>' /></ItemTemplate></asp:TemplateColumn>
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
