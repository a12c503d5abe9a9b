<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.kontrolPermintaan2" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Kontrol Permintaan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Kontrol Permintaan Barang</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td>Bagian</td><td><asp:DropDownList ID="ddlBagian" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnRefresh" runat="server" CausesValidation="false">Refresh</asp:LinkButton></td></tr>
</table>
<asp:Panel ID="pnlGrid" runat="server">
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="No. Permintaan" SortExpression="nominta"><ItemTemplate><asp:LinkButton ID="_lblNoMinta" runat="server" CommandName="__InfoKeterangan" CausesValidation="false" Text='<%# Eval("nominta") %>' />
<asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /><asp:Label ID="_lblKdGudang" runat="server" Visible="false" Text='<%# Eval("kdgudang") %>' /><asp:Label ID="_lblKdLokasi" runat="server" Visible="false" Text='<%# Eval("kdlokasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdbarang") %>' /> <asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmdesc1") %>' /><asp:Label ID="_lblNmitem2" runat="server" Visible="false" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diminta"><ItemTemplate><asp:Label ID="_lblQtyMinta" runat="server" Text='<%# Eval("qty") %>' /> <asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /><asp:Label ID="_lblFaktor" runat="server" Visible="false" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dikirim"><ItemTemplate><asp:TextBox ID="txtQtyKirim" runat="server" Columns="6" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Batal"><ItemTemplate><asp:CheckBox ID="_chkBatal" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Pakai"><ItemTemplate><asp:CheckBox ID="_chkPakai" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Distribusi"><ItemTemplate><asp:CheckBox ID="_chkDistribusi" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dipesan / Supplier"><ItemTemplate><asp:TextBox ID="txtQtyPesan" runat="server" Columns="6" Text="0" /> <asp:Label ID="_lblSatuanBs" runat="server" Text='<%# Eval("satuanbs") %>' /><asp:Label ID="_lblFaktorBs" runat="server" Visible="false" Text='<%# Eval("faktorbs") %>' />
<asp:TextBox ID="txtPBF" runat="server" Columns="20" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Permintaan Beli"><ItemTemplate><asp:CheckBox ID="_chkBeli" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Pesan"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnProses" runat="server" Text="Proses" />
</asp:Panel>
<asp:Panel ID="pnlMessage" runat="server"><asp:Label ID="lblMessage" runat="server" /> <asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" /></asp:Panel>
</form>
</body>
</html>
