<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.InformasiHargaRI" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Harga Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Informasi Harga Rawat Inap</h3>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<%-- One price column per room class (Kelas), added by the code: the columns are generated. --%>
<asp:DataGrid ID="gridInformasiHarga" runat="server" AutoGenerateColumns="true" />
<asp:Button ID="btnCountHpr" runat="server" Text="Hitung HPR" CausesValidation="false" />
</form>
</body>
</html>
