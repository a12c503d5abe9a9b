<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.KontrolPermintaan" %>
<!DOCTYPE html>
<html>
<head><title>Kontrol Permintaan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Kontrol Permintaan</h3>
<asp:Panel ID="pnlHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lbtnKodeGudangDist" runat="server" CausesValidation="false">Gudang Distribusi</asp:LinkButton></td><td><asp:TextBox ID="txtKodeGudangDist" runat="server" AutoPostBack="true" MaxLength="5" /> <asp:TextBox ID="lblNamaGudangDist" runat="server" ReadOnly="true" /></td>
    <td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiDist" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeGudangMinta" runat="server" CausesValidation="false">Gudang Peminta</asp:LinkButton></td><td><asp:TextBox ID="txtKodeGudangMinta" runat="server" AutoPostBack="true" MaxLength="5" /> <asp:TextBox ID="lblNamaGudangMinta" runat="server" ReadOnly="true" /></td>
    <td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiMinta" runat="server" /></td></tr>
<tr><td></td><td colspan="3"><asp:CheckBox ID="chkSemuaGudang" runat="server" Text="Semua gudang peminta" AutoPostBack="true" /> <asp:Button ID="btnRefresh" runat="server" Text="Tampilkan" /></td></tr>
</table>
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="No. Permintaan"><ItemTemplate><asp:Label ID="_lblNoMinta" runat="server" Text='<%# Eval("nominta") %>' />
<asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /><asp:Label ID="_lblKdGudang" runat="server" Visible="false" Text='<%# Eval("kdgudang") %>' /><asp:Label ID="_lblKdLokasi" runat="server" Visible="false" Text='<%# Eval("kdlokasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Barang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdbarang") %>' /> <asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diminta"><ItemTemplate><asp:Label ID="_lblQtyMinta" runat="server" Text='<%# Eval("qty") %>' /> <asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /><asp:Label ID="_lblFaktor" runat="server" Visible="false" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dikirim"><ItemTemplate><asp:TextBox ID="txtQtyKirim" runat="server" Columns="6" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Batal"><ItemTemplate><asp:CheckBox ID="_chkBatal" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Distribusi"><ItemTemplate><asp:CheckBox ID="_chkDistribusi" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dipesan / Supplier"><ItemTemplate><asp:TextBox ID="txtQtyPesan" runat="server" Columns="6" Text="0" /> <asp:Label ID="_lblSatuanBs" runat="server" Text='<%# Eval("satuanbs") %>' /><asp:Label ID="_lblFaktorBs" runat="server" Visible="false" Text='<%# Eval("faktorbs") %>' />
<asp:TextBox ID="txtPBF" runat="server" Columns="20" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Pesan"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnProcess" runat="server" Text="Proses" />
</asp:Panel>
<asp:Panel ID="pnlMessage" runat="server"><asp:Label ID="lblMessage" runat="server" /> <asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" /></asp:Panel>
</form>
</body>
</html>
