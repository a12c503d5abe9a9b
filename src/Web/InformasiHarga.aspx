<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.InformasiHarga" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Harga</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Informasi Harga</h3>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="gridInformasiHarga" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="kode" HeaderText="Kode" />
<asp:BoundColumn DataField="nama" HeaderText="Nama Item" />
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" />
<asp:BoundColumn DataField="hna+ppn" HeaderText="HNA + PPN" />
<asp:BoundColumn DataField="Tunai" HeaderText="Tunai" DataFormatString="{0:#,##0.00}" />
<asp:BoundColumn DataField="Hutang" HeaderText="Hutang" DataFormatString="{0:#,##0.00}" />
</Columns>
</asp:DataGrid>
<asp:Button ID="btnCountHpr" runat="server" Text="Hitung HPR" CausesValidation="false" />
</form>
</body>
</html>
