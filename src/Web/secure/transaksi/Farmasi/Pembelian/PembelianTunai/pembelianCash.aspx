<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai.pembelianCash" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>pembelianCash</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lBtnNoBukti" runat="server" />
<asp:TextBox ID="txtNoBukti" runat="server" />
<asp:TextBox ID="txtTanggal" runat="server" />
<asp:RequiredFieldValidator ID="rfvTanggal" runat="server" ControlToValidate="txtTanggal" ErrorMessage="Tanggal harus diisi" Display="Dynamic" />
<asp:LinkButton ID="lbtnKodeGudang" runat="server" />
<asp:TextBox ID="txtKodeGudang" runat="server" />
<asp:TextBox ID="lblNamaGudang" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="KodeGudang harus diisi" Display="Dynamic" />
<asp:Label ID="lblLokasi" runat="server" />
<asp:DropDownList ID="ddlLokasi" runat="server" />
<asp:Label ID="lblKeterangan" runat="server" />
<asp:DropDownList ID="ddlKeterangan" runat="server" />
<asp:CheckBox ID="chkPPn" runat="server" />
<asp:CheckBox ID="chkPosting" runat="server" />
<asp:TextBox ID="txtNoFPajak" runat="server" />
<asp:TextBox ID="txtTglFPajak" runat="server" />
<asp:LinkButton ID="lbtnKodeSupplier" runat="server" />
<asp:TextBox ID="txtKodeSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="KodeSupplier harus diisi" Display="Dynamic" />
<asp:Label ID="lblInformasiSupplier" runat="server" />
<asp:Label ID="lblNamaSupplier" runat="server" />
<asp:Label ID="lblAlamat" runat="server" />
<asp:Label ID="lblKota" runat="server" />
<asp:Label ID="lblTelepon" runat="server" />
<asp:Label ID="lblFax" runat="server" />
<asp:Label ID="lblKodePos" runat="server" />
<asp:Label ID="lblContact" runat="server" />
<asp:LinkButton ID="lBtnKodeItem" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtCounter" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtKodeItem" runat="server" />
<asp:RequiredFieldValidator ID="rfvPembBebas_AddNewRow_txtKodeItem" runat="server" ControlToValidate="TODO" ErrorMessage="PembBebas_AddNewRow_txtKodeItem harus diisi" Display="Dynamic" />
<asp:TextBox ID="PembBebas_AddNewRow_lblNamaItem" runat="server" />
<asp:RequiredFieldValidator ID="rfvPembBebas_AddNewRow_txtNamaItem" runat="server" ControlToValidate="TODO" ErrorMessage="PembBebas_AddNewRow_txtNamaItem harus diisi" Display="Dynamic" />
<asp:TextBox ID="PembBebas_AddNewRow_txtKuantitas" runat="server" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="TODO" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="TODO" ErrorMessage="Kuantitas1 harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:TextBox ID="PembBebas_AddNewRow_txtFaktor" runat="server" />
<asp:DropDownList ID="PembBebas_AddNewRow_ddlSatuan" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtharga" runat="server" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="TODO" ErrorMessage="Harga harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CheckBox ID="PembBebas_AddNewRow_chkPPN" runat="server" />
<asp:TextBox ID="PembBebas_AddNewRow_txtDiskon" runat="server" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="TODO" ErrorMessage="Diskon harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="TODO" ErrorMessage="Diskon harus diisi" Display="Dynamic" MinimumValue="0" MaximumValue="999999999" Type="Double" />
<asp:TextBox ID="PembBebas_AddNewRow_txtExpired" runat="server" />
<asp:Button ID="PembBebas_btnAddNewRow" runat="server" />
<asp:Button ID="PembBebas_btnDone" runat="server" />
<asp:Panel ID="panelPembBebasAddNewRow" runat="server" />
<asp:DataGrid ID="gridPembBebas" runat="server" />
<asp:Panel ID="panelHeader" runat="server" />
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:TextBox ID="lblTotal" runat="server" />
<asp:TextBox ID="lblDiskon" runat="server" />
<asp:TextBox ID="lblPPn" runat="server" />
<asp:Label ID="lblKetPPn" runat="server" />
<asp:TextBox ID="lblTotalAftPPn" runat="server" />
<asp:Label ID="lblJudulTotal" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Button ID="btnKonversiSatuan" runat="server" />
<asp:Button ID="btnSupplier" runat="server" />
<asp:Panel ID="pnlPosting" runat="server" />
<asp:Panel ID="pnlVoid" runat="server" />
<asp:Button ID="btnCetakPembelianTunai" runat="server" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" />
<asp:RadioButtonList ID="rdbCetakan" runat="server" />
<asp:TextBox ID="txtJmlLabel" runat="server" />
</form>
</body>
</html>
