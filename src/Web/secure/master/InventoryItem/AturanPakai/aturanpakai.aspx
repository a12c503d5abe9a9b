<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.AturanPakai.aturanpakai" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Aturan Pakai</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Aturan Pakai</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>Kode Aturan</td><td><asp:TextBox ID="txtKodeAturan" runat="server" AutoPostBack="true" MaxLength="15" />
<asp:LinkButton ID="lbtnKodeAturan" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>Nama Aturan</td><td><asp:TextBox ID="txtNamaAturan" runat="server" MaxLength="30" /></td></tr>
<tr><td>Keterangan</td><td><asp:TextBox ID="txtKetAturan" runat="server" MaxLength="50" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKodeAturan" runat="server" ControlToValidate="txtKodeAturan" ErrorMessage="Kode aturan pakai harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvNamaAturan" runat="server" ControlToValidate="txtNamaAturan" ErrorMessage="Nama aturan pakai harus diisi" Display="Dynamic" />
</asp:Panel>
<asp:DataList ID="listNavigasi" runat="server" Visible="false" />
<asp:Button ID="btnSave" runat="server" Text="Simpan" Visible="false" />
<asp:Button ID="btnInputDone" runat="server" Text="Selesai" Visible="false" CausesValidation="false" />
<asp:Button ID="btnDelete" runat="server" Text="Hapus" Visible="false" CausesValidation="false" />
</form>
</body>
</html>
