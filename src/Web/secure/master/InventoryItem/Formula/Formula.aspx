<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.Formula.Formula" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Formula Racikan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Formula Racikan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>Kode Item Formula</td><td><asp:TextBox ID="txtKodeBarang" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="txtNmItem" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtSatuanKecil" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtSatuanBesar" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" /></td></tr>
<tr><td>Biaya</td><td><asp:TextBox ID="txtFCost" runat="server" /> <asp:CheckBox ID="chkPersen" runat="server" Text="Persen" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKode" runat="server" ControlToValidate="txtKodeBarang" ErrorMessage="Kode item formula harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvKeterangan" runat="server" ControlToValidate="txtNmItem" ErrorMessage="Item formula tidak dikenal" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvKetr" runat="server" ControlToValidate="txtFCost" ErrorMessage="Biaya harus diisi" Display="Dynamic" />
</asp:Panel>
<asp:DataGrid ID="gridFormulaDt" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn SortExpression="kdBarang">
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Kode Bahan</HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmItem") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty Pakai" SortExpression="qtypakai"><ItemTemplate><asp:Label ID="_lblQtyPakai" runat="server" Text='<%# Eval("qtypakai") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelFormulaAddNewRow" runat="server">
Bahan <asp:TextBox ID="txtFldKdBarang" runat="server" AutoPostBack="true" /><asp:LinkButton ID="lblFldKdBarang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="txtFldNmItem" runat="server" ReadOnly="true" />
Qty <asp:TextBox ID="txtFldQtyPakai" runat="server" /> <asp:TextBox ID="txtFldSatuanKecil" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvFldKdBarang" runat="server" ControlToValidate="txtFldKdBarang" ErrorMessage="Kode bahan harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvQtyPakai" runat="server" ControlToValidate="txtFldQtyPakai" ErrorMessage="Qty pakai harus diisi" Display="Dynamic" />
<asp:Button ID="FormulaDt_btnAddNewRow" runat="server" Text="Simpan Bahan" />
<asp:Button ID="FormulaDt_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
