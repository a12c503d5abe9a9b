<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ApprovalPermintaanBarang" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Approval Permintaan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Approval Permintaan Barang</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Bagian</td><td><asp:DropDownList ID="ddlBagian" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:Panel ID="pnlGrid" runat="server">
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="No. Permintaan" SortExpression="nominta"><ItemTemplate><asp:LinkButton ID="_lblNoMinta" runat="server" CommandName="__InfoKeterangan" CausesValidation="false" Text='<%# Eval("nominta") %>' /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:Label ID="_lblQtyMinta" runat="server" Text='<%# Eval("qty") %>' /> <asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Approve"><ItemTemplate><asp:CheckBox ID="_chkApproval" runat="server" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("approval")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Batal"><ItemTemplate><asp:CheckBox ID="_chkBatal" runat="server" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("batal")) %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnProses" runat="server" Text="Proses" />
</asp:Panel>
<asp:Panel ID="pnlMessage" runat="server"><asp:Label ID="lblMessage" runat="server" /> <asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" /></asp:Panel>
</form>
</body>
</html>
