<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRI.returResepRiSelReg" %>
<!DOCTYPE html>
<html>
<head><title>Retur Resep Rawat Inap - Pilih Registrasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Retur Resep Rawat Inap - Pilih Registrasi</h3>
<asp:CheckBox ID="chkSemua" runat="server" Text="Semua ruang" AutoPostBack="true" />
Ruang <asp:DropDownList ID="ddlRuang" runat="server" AutoPostBack="true" />
<asp:DataGrid ID="gridPasienRI" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="norm" HeaderText="No. RM" SortExpression="norm" />
<asp:BoundColumn DataField="nama" HeaderText="Nama" SortExpression="nama" />
<asp:BoundColumn DataField="nmruang" HeaderText="Ruang" SortExpression="nmruang" />
<asp:BoundColumn DataField="nott" HeaderText="TT" />
<asp:BoundColumn DataField="nmdokter" HeaderText="Dokter" />
<asp:BoundColumn DataField="tglmasuk" HeaderText="Tgl. Masuk" DataFormatString="{0:dd-MM-yyyy}" SortExpression="tglmasuk" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
