<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI.ResepRiSelReg" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Resep Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Resep Rawat Inap</h3>
<asp:CheckBox ID="chkAllPasien" runat="server" Text="Semua pasien rawat inap" AutoPostBack="true" />
<asp:Panel ID="pnl_1" runat="server">
<asp:CheckBox ID="chkSemua" runat="server" Text="Semua ruang" AutoPostBack="true" />
Ruang <asp:DropDownList ID="ddlRuang" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="lbtnRefresh" runat="server" Text="Refresh" />
No. Registrasi <asp:TextBox ID="txtNoReg" runat="server" /> <asp:Button ID="BtnNoReg" runat="server" Text="Buka" />
<asp:DataGrid ID="gridPasienRI" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="nama" HeaderText="Nama" />
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" />
<asp:BoundColumn DataField="norm" HeaderText="No. RM" />
<asp:BoundColumn DataField="nmruang" HeaderText="Ruang" />
<asp:BoundColumn DataField="nott" HeaderText="TT" />
<asp:BoundColumn DataField="nmkelas" HeaderText="Kelas" />
<asp:BoundColumn DataField="nmdokter" HeaderText="Dokter" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="pnl_2" runat="server">
Tanggal <uc:calendarModule2 ID="calTanggal" runat="server" />
<asp:LinkButton ID="lbtnRefresh2" runat="server" Text="Refresh" />
No. Bukti <asp:TextBox ID="txtNoBukti" runat="server" /> <asp:Button ID="btnNoBukti" runat="server" Text="Buka" />
No. Registrasi <asp:TextBox ID="txtNoreg2" runat="server" /> <asp:Button ID="btnGo2" runat="server" Text="Buka" />
<br /><asp:Label ID="lblTotalNoBukti" runat="server" /><asp:TextBox ID="txtTotalNoBukti" runat="server" ReadOnly="true" />
<asp:Panel ID="pnlPasienRI2" runat="server">
<asp:DataGrid ID="gridPasienRI2" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="nama" HeaderText="Nama" SortExpression="nama" />
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="nobukti" HeaderText="No. Bukti" SortExpression="nobukti" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="pnlPasienRI3" runat="server">
<asp:Panel ID="List" runat="server">
<asp:Panel ID="pnlGrid" runat="server">
<asp:DataGrid ID="gridPasienRI3" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="nama" HeaderText="Nama" SortExpression="nama" />
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="nobukti" HeaderText="No. Bukti" SortExpression="nobukti" />
<asp:TemplateColumn HeaderText="No. Order" SortExpression="NoJO"><ItemTemplate><asp:Label ID="_lblNoJO" runat="server" Text='<%# Eval("NoJO") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="TipeJenisResep" HeaderText="Tipe" />
<asp:TemplateColumn HeaderText="Dilayani"><ItemTemplate><asp:CheckBox ID="_chkValidasi" runat="server" />
<asp:LinkButton ID="_lbtnSave" runat="server" CommandName="Save" Text="Simpan" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
</asp:Panel>
</asp:Panel>
</asp:Panel>
</form>
</body>
</html>
