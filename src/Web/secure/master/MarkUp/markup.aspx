<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.MarkUp.markup" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Markup</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Markup</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>Kode Markup</td><td><asp:TextBox ID="txtKodeMarkup" runat="server" AutoPostBack="true" MaxLength="5" /><asp:LinkButton ID="lbtnKodeMarkUp" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>Nama Markup</td><td><asp:TextBox ID="txtNmMarkup" runat="server" MaxLength="50" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKodeMarkUp" runat="server" ControlToValidate="txtKodeMarkup" ErrorMessage="Kode markup harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvNmMarkUp" runat="server" ControlToValidate="txtNmMarkup" ErrorMessage="Nama markup harus diisi" Display="Dynamic" />
</asp:Panel>
<asp:DataGrid ID="gridMarkUp" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn SortExpression="min_">
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Harga Minimum</HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblMinimum" runat="server" Text='<%# Eval("min_") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga Maximum" SortExpression="max_"><ItemTemplate><asp:Label ID="_lblMaximum" runat="server" Text='<%# Eval("max_") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Markup (%)" SortExpression="markup"><ItemTemplate><asp:Label ID="_lblPersen" runat="server" Text='<%# Eval("markup") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelMarkUpAddNewRow" runat="server">
Minimum <asp:TextBox ID="txtFldMinimum" runat="server" /> Maximum <asp:TextBox ID="txtFldMaximum" runat="server" /> Markup (%) <asp:TextBox ID="txtFldPersen" runat="server" />
<asp:Button ID="MarkUpdt_btnAddNewRow" runat="server" Text="Simpan Baris" />
<asp:Button ID="MarkUpdt_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
