<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.MasterItem.konvsat2" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Konversi Satuan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Konversi Satuan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<p>Item: <asp:Label ID="lblKodeBarang" runat="server" /> <asp:Label ID="lblNamaBarang" runat="server" /></p>
<asp:DataGrid ID="gridKonvSat" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:LinkButton ID="_lbtnSelect" runat="server" CommandName="select" CausesValidation="false"><asp:Label ID="_lblSatuanAlt" runat="server" Text='<%# Eval("satuanalt") %>' /></asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><%# Eval("faktor") %></ItemTemplate></asp:TemplateColumn>

<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelKonvSatAddNewRow" runat="server">
Satuan <asp:TextBox ID="AddNewRow_txtKodeSatuan" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnKodeSatuan" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="AddNewRow_txtNamaSatuan" runat="server" ReadOnly="true" />
Faktor <asp:TextBox ID="AddNewRow_txtFaktor" runat="server" />

<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeSatuan" runat="server" ControlToValidate="AddNewRow_txtKodeSatuan" ErrorMessage="Kode satuan harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cv_AddNewRow_txtFaktor" runat="server" ControlToValidate="AddNewRow_txtFaktor" Operator="DataTypeCheck" Type="Double" ErrorMessage="Faktor harus berupa angka" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
