<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD.ResepRdSelReg" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Resep Rawat Darurat - Pilih Registrasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<table>
<tr><td>Tanggal</td><td><uc:calendarModule2 ID="calTanggal" runat="server" /></td>
<td><asp:CheckBox ID="chkAllPasien" runat="server" AutoPostBack="true" Text="Semua Pasien" /></td>
<td><asp:LinkButton ID="lbtnRefresh" runat="server">Refresh</asp:LinkButton></td></tr>
<tr><td>No. Registrasi</td><td><asp:TextBox ID="txtNoReg" runat="server" /> <asp:Button ID="BtnNoReg" runat="server" Text="Buka" /></td>
<td colspan="2"><asp:Label ID="lblTotPasien" runat="server">Total Pasien</asp:Label> <asp:TextBox ID="txtTotPasien" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:DataGrid ID="grdRegHeader" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="No. Registrasi" SortExpression="noreg"><ItemTemplate><asp:Label ID="grdRegHeader_lblNoreg" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "noreg") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nama" HeaderText="Nama" SortExpression="nama" />
<asp:BoundColumn DataField="kddokter" HeaderText="Dokter" SortExpression="kddokter" />
<asp:BoundColumn DataField="nobukti" HeaderText="No. Bukti" SortExpression="nobukti" />
<asp:BoundColumn DataField="notransaksi" HeaderText="No. Resep" />
<asp:TemplateColumn HeaderText="Triage"><ItemTemplate><asp:Panel ID="pnlTriage" runat="server"><%# DataBinder.Eval(Container.DataItem, "Triage") %></asp:Panel></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. JO"><ItemTemplate><asp:Label ID="_lblNoJO" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nojo") %>' />
<asp:CheckBox ID="grdRegHeader_chkValidasi" runat="server" /> <asp:LinkButton ID="_lbtnSave" runat="server" CommandName="Save">Dilayani</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:DataGrid ID="gridInformasiPasien" runat="server" AutoGenerateColumns="false" Visible="false">
<Columns>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" />
<asp:BoundColumn DataField="nama" HeaderText="Nama" />
<asp:BoundColumn DataField="nobukti" HeaderText="No. Bukti" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
