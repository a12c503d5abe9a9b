<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.InformasiResep" %>
<!DOCTYPE html>
<html>
<head><title>Informasi Resep</title>
<meta http-equiv="refresh" content="60" />
</head>
<body>
<form id="frmStatRsp" runat="server">
<h2><asp:Label ID="lblCompanyName" runat="server" /></h2>
<asp:Label ID="lblCompanyAddress" runat="server" /><br />
<asp:Label ID="lblTlp" runat="server" /> <asp:Label ID="lblWeb" runat="server" /><br />
<asp:Label ID="lblDateTime" runat="server" />
<asp:Panel ID="panelgridRinci" runat="server">
<h3>Resep Dalam Proses</h3>
<asp:DataGrid ID="gridOnProgressedResep" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<Columns>
<asp:BoundColumn DataField="noresep" HeaderText="No. Resep" />
<asp:BoundColumn DataField="AppID" HeaderText="Asal" />
<asp:BoundColumn DataField="nocm" HeaderText="No. RM" />
</Columns>
</asp:DataGrid>
<h3>Resep Selesai</h3>
<asp:DataGrid ID="gridCompletedResep" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<Columns>
<asp:BoundColumn DataField="noresep" HeaderText="No. Resep" />
<asp:BoundColumn DataField="AppID" HeaderText="Asal" />
<asp:BoundColumn DataField="nocm" HeaderText="No. RM" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
