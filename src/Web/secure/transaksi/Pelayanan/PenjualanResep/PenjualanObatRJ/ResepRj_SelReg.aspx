<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ.ResepRj_SelReg" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Resep Rawat Jalan - Pilih Registrasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<table>
<tr><td>Tanggal</td><td><uc:calendarModule2 ID="calTanggal" runat="server" /></td>
<td><asp:LinkButton ID="lbtnPoli" runat="server" CausesValidation="false">Poliklinik</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodePoli" runat="server" AutoPostBack="true" /> <asp:Label ID="Desc_txtKodePoli" runat="server" /></td>
<td><asp:CheckBox ID="chkAllPasien" runat="server" AutoPostBack="true" Text="Semua Pasien" /></td>
<td><asp:LinkButton ID="lbtnRefresh" runat="server">Refresh</asp:LinkButton></td></tr>
<tr><td>No. JO</td><td><asp:TextBox ID="txtNoReg" runat="server" /> <asp:Button ID="BtnNoReg" runat="server" Text="Buka" /></td>
<td colspan="4"><asp:Label ID="lblTotPasien" runat="server">Total Pasien : </asp:Label> <asp:TextBox ID="txtTotPasien" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:DataGrid ID="grdRegHeader" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="nmpoli" HeaderText="Poliklinik" SortExpression="nmpoli" />
<asp:TemplateColumn HeaderText="No. Registrasi" SortExpression="noreg"><ItemTemplate><asp:Label ID="grdRegHeader_lblNoreg" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "noreg") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nama" HeaderText="Nama" SortExpression="nama" />
<asp:BoundColumn DataField="kddokter" HeaderText="Dokter" SortExpression="kddokter" />
<asp:BoundColumn DataField="nobukti" HeaderText="No. Bukti" SortExpression="nobukti" />
<asp:BoundColumn DataField="notransaksi" HeaderText="No. Resep" />
<asp:TemplateColumn HeaderText="No. JO"><ItemTemplate><asp:Label ID="_lblNoJO" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nojo") %>' />
<asp:CheckBox ID="grdRegHeader_chkValidasi" runat="server" /> <asp:LinkButton ID="_lbtnSave" runat="server" CommandName="Save">Dilayani</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
