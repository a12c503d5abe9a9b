<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Stock.Penyesuaian.Penyesuaian" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Penyesuaian Stock</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Penyesuaian Stock</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlPosting" runat="server"><b>SUDAH DIPOSTING (APPROVED)</b></asp:Panel>
<table>
<tr><td><asp:LinkButton ID="lbtnNoAdjust" runat="server" CausesValidation="false">No. Penyesuaian</asp:LinkButton></td><td><asp:TextBox ID="txtNoAdjust" runat="server" AutoPostBack="true" MaxLength="10" /></td>
    <td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" />
    <asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
    <td colspan="2"><asp:TextBox ID="txtNamaGudang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnBarang" runat="server" CausesValidation="false">Barang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeBarang" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:RequiredFieldValidator ID="rfvBarang" runat="server" ControlToValidate="txtKodeBarang" ErrorMessage="Barang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
    <td colspan="2"><asp:TextBox ID="txtNamaBarang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas Penyesuaian</td><td><asp:TextBox ID="lblQtyStOpname" runat="server" />
    <asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="lblQtyStOpname" Operator="DataTypeCheck" Type="Double" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic">*</asp:CompareValidator></td>
    <td>Satuan</td><td><asp:DropDownList ID="ddlSatuan" runat="server" />
    <asp:RequiredFieldValidator ID="rfvSatuan" runat="server" ControlToValidate="ddlSatuan" ErrorMessage="Satuan harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:LinkButton ID="lbtnExpired" runat="server" CausesValidation="false">Expired</asp:LinkButton></td><td><asp:TextBox ID="txtExpired" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td>
    <td>Keterangan</td><td><asp:DropDownList ID="ddlKeterangan" runat="server" /></td></tr>
<tr><td>Catatan</td><td colspan="3"><asp:TextBox ID="txtCatatan" runat="server" MaxLength="250" Columns="60" /></td></tr>
</table>
<table>
<tr><td>Stock Sekarang</td><td><asp:Label ID="lblQtySt" runat="server" /> <asp:Label ID="lblSatSt" runat="server" /></td><td>Satuan Besar</td><td><asp:Label ID="lblSatBs" runat="server" /></td></tr>
<tr><td>Harga Stock</td><td><asp:Label ID="lblHargaStockNow" runat="server" /></td><td>Harga Akhir</td><td><asp:Label ID="lblHargaAkhir" runat="server" /></td></tr>
<tr><td>Harga Dasar</td><td><asp:Label ID="lblHargaDasarNow" runat="server" /></td><td>Harga Dasar + PPn</td><td><asp:Label ID="lblHargaDasarPPnNow" runat="server" /></td></tr>
<tr><td>Harga Dasar Besar</td><td><asp:Label ID="lblHargaDasarBNow" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
