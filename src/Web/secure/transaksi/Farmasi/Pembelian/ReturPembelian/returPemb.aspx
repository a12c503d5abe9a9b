<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.ReturPembelian.returPemb" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>returPemb</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lBtnNoRetur" runat="server" />
<asp:TextBox ID="txtNoRetur" runat="server" />
<asp:TextBox ID="txtTglRetur" runat="server" />
<asp:LinkButton ID="lbtnNoBPB" runat="server" />
<asp:TextBox ID="txtNoBPB" runat="server" />
<asp:RequiredFieldValidator ID="rfvNoBPB" runat="server" ControlToValidate="txtNoBPB" ErrorMessage="NoBPB harus diisi" Display="Dynamic" />
<asp:LinkButton ID="lbtnGudang" runat="server" />
<asp:TextBox ID="txtGudang" runat="server" />
<asp:TextBox ID="lblNamaGudang" runat="server" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" />
<asp:Label ID="lblLokasi" runat="server" />
<asp:DropDownList ID="ddlLokasi" runat="server" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic" />
<asp:Label ID="lblCatatan" runat="server" />
<asp:DropDownList ID="ddlCatatan" runat="server" />
<asp:Label ID="lblPenggantian" runat="server" />
<asp:DropDownList ID="ddlPenggantian" runat="server" />
<asp:LinkButton ID="lbtnKodeSupplier" runat="server" />
<asp:TextBox ID="txtKodeSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="KodeSupplier harus diisi" Display="Dynamic" />
<asp:Label ID="lblNamaSupplier" runat="server" />
<asp:Label ID="lblInformasiSupplier" runat="server" />
<asp:Label ID="lblAlamat" runat="server" />
<asp:Label ID="lblKota" runat="server" />
<asp:Label ID="lblTelepon" runat="server" />
<asp:Label ID="lblFax" runat="server" />
<asp:Label ID="lblKodePos" runat="server" />
<asp:Label ID="lblContact" runat="server" />
<asp:LinkButton ID="lBtnCounter" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtCounter" runat="server" />
<asp:LinkButton ID="lBtnKodeItem" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtKodeItem" runat="server" />
<asp:RequiredFieldValidator ID="rfvRetur_AddNewRow_txtKodeItem" runat="server" ControlToValidate="TODO" ErrorMessage="Retur_AddNewRow_txtKodeItem harus diisi" Display="Dynamic" />
<asp:TextBox ID="Retur_AddNewRow_lblNamaItem" runat="server" />
<asp:CheckBox ID="chkNonStock" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtKuantitas" runat="server" />
<asp:DropDownList ID="Retur_AddNewRow_ddlSatuan" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtFaktor" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtExpired" runat="server" />
<asp:TextBox ID="Retur_AddnewRow_txtNoBatch" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtharga" runat="server" />
<asp:TextBox ID="Retur_AddNewRow_txtDiskonPc" runat="server" />
<asp:RangeValidator ID="rvDiskonPc" runat="server" ControlToValidate="txtHdDiskonPc" ErrorMessage="DiskonPc harus diisi" Display="Dynamic" MinimumValue="0" MaximumValue="999999999" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc" runat="server" ControlToValidate="txtHdDiskonPc" ErrorMessage="DiskonPc harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:TextBox ID="Retur_AddNewRow_txtDiskonPc2" runat="server" />
<asp:RangeValidator ID="rvDiskonPc2" runat="server" ControlToValidate="TODO" ErrorMessage="DiskonPc2 harus diisi" Display="Dynamic" MinimumValue="0" MaximumValue="999999999" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc2" runat="server" ControlToValidate="TODO" ErrorMessage="DiskonPc2 harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Button ID="Retur_btnAddNewRow" runat="server" />
<asp:Button ID="Retur_btnDone" runat="server" />
<asp:Panel ID="panelReturAddNewRow" runat="server" />
<asp:DataGrid ID="gridRetur" runat="server" />
<asp:Label ID="lblJudulTotal" runat="server" />
<asp:TextBox ID="lblTotal" runat="server" />
<asp:Label ID="lblJudulTotalDiskonDT" runat="server" />
<asp:TextBox ID="lblTotalDiskonDT" runat="server" />
<asp:Label ID="lblHdDiskonPc" runat="server" />
<asp:TextBox ID="txtHdDiskonPc" runat="server" />
<asp:Label ID="lblHdDiskonRp" runat="server" />
<asp:TextBox ID="txtHdDiskonRp" runat="server" />
<asp:Label ID="lblMaterai" runat="server" />
<asp:TextBox ID="txtMaterai" runat="server" />
<asp:Label ID="lblPPn" runat="server" />
<asp:TextBox ID="txtPPn" runat="server" />
<asp:Label ID="lblJudulTotalAkhir" runat="server" />
<asp:TextBox ID="lblTotalAkhir" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server" />
<asp:Panel ID="panelSalinRetur" runat="server" />
<asp:Button ID="btnSalinRetur" runat="server" />
<asp:Button ID="btnSaveRetur" runat="server" />
<asp:Button ID="btnCancel" runat="server" />
<asp:DataGrid ID="gridSalinRetur" runat="server" />
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:Panel ID="pnlPosting" runat="server" />
<asp:CheckBox ID="chkPosting" runat="server" />
<asp:CheckBox ID="chkPPn" runat="server" />
<asp:TextBox ID="AddNewRow_QtyStock" runat="server" />
<asp:Label ID="lblError" runat="server" />
<asp:Button ID="btnCetakRetPenerimaanTanpaNilai" runat="server" />
<asp:Button ID="btnCetakRetPenerimaanDenganNilai" runat="server" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" />
<asp:RadioButtonList ID="rdbCetakan" runat="server" />
<asp:TextBox ID="txtJmlLabel" runat="server" />
</form>
</body>
</html>
