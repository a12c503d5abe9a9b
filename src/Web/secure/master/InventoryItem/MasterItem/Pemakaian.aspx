<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.InventoryItem.MasterItem.Pemakaian" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Pemakaian Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Pemakaian Item per Bulan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<table>
<tr><td>Item</td><td><asp:TextBox ID="lblKodeBarang" runat="server" ReadOnly="true" /> <asp:Label ID="lblNamaBarang" runat="server" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtGudang" runat="server" AutoPostBack="true" MaxLength="5" /><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblNamaGudang" runat="server" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true"><asp:ListItem Value="" Text="" /></asp:DropDownList>
<asp:Button ID="btnQuery" runat="server" Text="Tampilkan" CausesValidation="false" /></td></tr>
</table>
<asp:DataGrid ID="dgPemakaian" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Bulan</HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblBulan" runat="server" Text='<%# Eval("bulan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tahun"><ItemTemplate><asp:Label ID="_lblTahun" runat="server" Text='<%# Eval("tahun") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Pemakaian"><ItemTemplate><asp:Label ID="_lblPemakaian" runat="server" Text='<%# Eval("pemakaian") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelPemakaian" runat="server">
Bulan <asp:DropDownList ID="ddlBulan" runat="server">
<asp:ListItem>01</asp:ListItem><asp:ListItem>02</asp:ListItem><asp:ListItem>03</asp:ListItem><asp:ListItem>04</asp:ListItem>
<asp:ListItem>05</asp:ListItem><asp:ListItem>06</asp:ListItem><asp:ListItem>07</asp:ListItem><asp:ListItem>08</asp:ListItem>
<asp:ListItem>09</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem>
</asp:DropDownList>
Tahun <asp:DropDownList ID="ddlTahun" runat="server" />
Pemakaian <asp:TextBox ID="txtPemakaian" runat="server" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
