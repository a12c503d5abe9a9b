<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.PermintaanBarang_Grid" %>
<%-- The grid piece of Web/Permintaan/PermintaanBarang.aspx, on its own: no behaviour (nothing binds it). --%>
<!DOCTYPE html>
<html>
<head><title>Permintaan Barang - Daftar Item</title></head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Barang" />
<asp:BoundColumn DataField="nmdesc1" HeaderText="Nama Barang" />
<asp:BoundColumn DataField="qty" HeaderText="Kuantitas" />
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
