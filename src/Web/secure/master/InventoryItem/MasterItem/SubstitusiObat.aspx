<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.MasterItem.SubstitusiObat" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Substitusi Obat</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="frmKonvSat" runat="server">
<h3>Substitusi Obat</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<p>Item: <asp:Label ID="lblKodeBarang" runat="server" /> <asp:Label ID="lblNamaBarang" runat="server" /></p>
<asp:DataGrid ID="gridGenerik" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Kode Substitusi"><ItemTemplate><asp:Label ID="_lblSatuanAlt" runat="server" Text='<%# Eval("kdBrgGenerik") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelGenerikAddNewRow" runat="server">
Kode Item Substitusi <asp:TextBox ID="AddNewRow_txtKodeBrgGen" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnKodeBrgGen" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="AddNewRow_txtNamaBrgGen" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBrgGen" runat="server" ControlToValidate="AddNewRow_txtKodeBrgGen" ErrorMessage="Kode item substitusi harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtNamaBrgGen" runat="server" ControlToValidate="AddNewRow_txtNamaBrgGen" ErrorMessage="Item substitusi tidak dikenal" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
