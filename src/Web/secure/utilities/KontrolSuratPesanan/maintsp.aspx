<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.KontrolSuratPesanan.maintsp" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Kontrol Surat Pesanan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Kontrol Surat Pesanan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlGrid" runat="server">
Tanggal <asp:Label ID="lblTgl" runat="server" />
Status PO <asp:DropDownList ID="ddlStatusPO" runat="server" />
<asp:Panel ID="pnlFilterUmurPO" runat="server">Umur PO (hari) &gt;= <asp:TextBox ID="txtUmurPO" runat="server" Columns="4" /> <asp:Button ID="btnUmurPO" runat="server" Text="Tampilkan" /></asp:Panel>
<asp:DataGrid ID="gridMaintSP" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /><asp:Label ID="_lblCounter" runat="server" Text='<%# Eval("counter") %>' Visible="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. PO" SortExpression="nopesan"><ItemTemplate><asp:Label ID="_lblNoPesan" runat="server" Text='<%# Eval("nopesan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Permintaan" SortExpression="nominta"><ItemTemplate><asp:Label ID="_lblNoMinta" runat="server" Text='<%# Eval("nominta") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdbarang") %>' /> <%# Eval("nmbarang") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sisa" SortExpression="qtysisa"><ItemTemplate><asp:Label ID="_lblQtySisa" runat="server" Text='<%# Eval("qtysisa") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sisa (Sat. Pesan)"><ItemTemplate><asp:Label ID="_lblQtySisaBs" runat="server" Text='<%# Eval("qtysisabs") %>' /> <asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# Eval("harga") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier"><ItemTemplate><asp:TextBox ID="TxtSupplier" runat="server" Text='<%# Eval("pbf") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="UmurPO" HeaderText="Umur PO" SortExpression="UmurPO" />
</Columns>
</asp:DataGrid>
<asp:Button ID="btnClosePO" runat="server" Text="Tutup PO" />
<asp:Button ID="btnGeneratedPO" runat="server" Text="Buat PO Baru" />
</asp:Panel>
<asp:Panel ID="pnlMessage" runat="server">
<asp:Label ID="lblMessage" runat="server" /><br />
<asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
