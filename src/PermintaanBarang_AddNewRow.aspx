<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.PermintaanBarang_AddNewRow" %>
<%-- The add-row piece of Web/Permintaan/PermintaanBarang.aspx, on its own: no behaviour. --%>
<!DOCTYPE html>
<html>
<head><title>Permintaan Barang - Tambah Item</title></head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="panelPermintaanAddNewRow" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeItem" runat="server" MaxLength="10" />
    <asp:TextBox ID="txtNamaItem" runat="server" ReadOnly="true" /> <asp:Label ID="lblKodeLine" runat="server" /> <asp:TextBox ID="txtCounter" runat="server" Visible="false" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="txtKuantitas" runat="server" /> <asp:DropDownList ID="ddlSatuan" runat="server" /> Faktor <asp:TextBox ID="txtFaktor" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKodeItem" runat="server" ControlToValidate="txtKodeItem" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvtxtKuantitas" runat="server" ControlToValidate="txtKuantitas" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="txtKuantitas" Operator="DataTypeCheck" Type="Double" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="txtKuantitas" Operator="GreaterThan" ValueToCompare="0" Type="Double" ErrorMessage="Kuantitas harus lebih dari 0" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
