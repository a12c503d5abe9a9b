<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.InformasiHargaBeliItem" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Harga Beli Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Informasi Harga Beli Item</h3>
<asp:LinkButton ID="lbtnKodeItem" runat="server">Kode Item</asp:LinkButton>
<asp:TextBox ID="txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:Label ID="txtNamaItem" runat="server" />
<asp:DataGrid ID="gridInformasiHarga" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="KdSupplier" HeaderText="Kode Supplier" SortExpression="KdSupplier" />
<asp:BoundColumn DataField="namaSupplier" HeaderText="Supplier" SortExpression="namaSupplier" />
<asp:BoundColumn DataField="SatuanAlt" HeaderText="Satuan" SortExpression="SatuanAlt" />
<asp:BoundColumn DataField="Harga" HeaderText="Harga" SortExpression="Harga" DataFormatString="{0:#,##0.00}" />
<asp:BoundColumn DataField="Diskon" HeaderText="Diskon (%)" SortExpression="Diskon" DataFormatString="{0:#,##0.00}" />
<asp:TemplateColumn HeaderText="PPn"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" Enabled="false" Checked='<%# Convert.ToBoolean(DataBinder.Eval(Container.DataItem, "fPPN")) %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
