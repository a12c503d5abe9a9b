<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.SettingVariable" %>
<!DOCTYPE html>
<html>
<head><title>Setting Variabel</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Setting Variabel</h3>
<asp:DataGrid ID="gridSetVar" runat="server" AutoGenerateColumns="false" DataKeyField="kode"
 OnItemDataBound="gridSetVar_OnItemDataBound" OnEditCommand="gridSetVar_OnEditCommand"
 OnUpdateCommand="gridSetVar_OnUpdateCommand" OnCancelCommand="gridSetVar_OnCancelCommand">
<Columns>
<asp:TemplateColumn HeaderText="Kode">
<ItemTemplate><asp:Label ID="_lblKode" runat="server" Text='<%# Eval("kode") %>' /></ItemTemplate>
<EditItemTemplate><asp:Label ID="_lblKode" runat="server" Text='<%# Eval("kode") %>' /></EditItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nilai">
<ItemTemplate><asp:Label ID="_lblNilai" runat="server" Text='<%# Eval("nilai") %>' /></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="__txtNilai" runat="server" Text='<%# Eval("nilai") %>' /></EditItemTemplate></asp:TemplateColumn>
<asp:EditCommandColumn EditText="Ubah" UpdateText="Simpan" CancelText="Batal" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
