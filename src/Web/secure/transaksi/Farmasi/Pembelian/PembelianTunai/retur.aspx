<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai.retur" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>retur</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<%-- TODO: panelHeader As Panel --%>
<%-- TODO: lBtnNoRetur As LinkButton --%>
<%-- TODO: txtNoRetur As TextBox --%>
<%-- TODO: txtTanggal As TextBox --%>
<%-- TODO: lbtnKodeSupplier As LinkButton --%>
<%-- TODO: txtKodeSupplier As TextBox --%>
<%-- TODO: rfvKodeSupplier As RequiredFieldValidator --%>
<%-- TODO: lblInformasiSupplier As Label --%>
<%-- TODO: lblNamaSupplier As Label --%>
<%-- TODO: lblAlamat As Label --%>
<%-- TODO: lblKota As Label --%>
<%-- TODO: lblTelepon As Label --%>
<%-- TODO: lblFax As Label --%>
<%-- TODO: lblKodePos As Label --%>
<%-- TODO: lblContact As Label --%>
<%-- TODO: lbtnNoBPB As LinkButton --%>
<%-- TODO: txtNoBPB As TextBox --%>
<%-- TODO: rfvNoBPB As RequiredFieldValidator --%>
<%-- TODO: lbtnGudang As LinkButton --%>
<%-- TODO: txtKodeGudang As TextBox --%>
<%-- TODO: txtNamaGudang As TextBox --%>
<%-- TODO: rfvGudang As RequiredFieldValidator --%>
<%-- TODO: lblLokasi As Label --%>
<%-- TODO: ddlLokasi As DropDownList --%>
<%-- TODO: rfvLokasi As RequiredFieldValidator --%>
<%-- TODO: lblCatatan As Label --%>
<%-- TODO: ddlCatatan As DropDownList --%>
<%-- TODO: chkPosting As CheckBox --%>
<%-- TODO: chkPPn As CheckBox --%>
<%-- TODO: panelReturAddNewRow As Panel --%>
<%-- TODO: Retur_AddNewRow_chkNonMaster As CheckBox --%>
<%-- TODO: lBtnCounter As LinkButton --%>
<%-- TODO: Retur_AddNewRow_txtCounter As TextBox --%>
<%-- TODO: Retur_AddNewRow_txtKodeItem As TextBox --%>
<%-- TODO: Retur_AddNewRow_txtNamaItem As TextBox --%>
<%-- TODO: chkNonStock As CheckBox --%>
<%-- TODO: Retur_AddNewRow_txtKuantitas As TextBox --%>
<%-- TODO: AddNewRow_QtyStock As TextBox --%>
<%-- TODO: Retur_AddNewRow_ddlSatuan As DropDownList --%>
<%-- TODO: Retur_AddNewRow_txtFaktor As TextBox --%>
<%-- TODO: Retur_AddNewRow_txtharga As TextBox --%>
<%-- TODO: Retur_AddNewRow_txtDiskonPc As TextBox --%>
<%-- TODO: rvDiskonPc As RangeValidator --%>
<%-- TODO: cvDiskonPc As CompareValidator --%>
<%-- TODO: Retur_AddNewRow_txtExpired As TextBox --%>
<%-- TODO: Retur_AddnewRow_txtNoBatch As TextBox --%>
<%-- TODO: Retur_btnAddNewRow As Button --%>
<%-- TODO: Retur_btnDone As Button --%>
<%-- TODO: gridRetur As DataGrid --%>
<%-- TODO: lblJudulTotal As Label --%>
<%-- TODO: lblTotal As TextBox --%>
<%-- TODO: lblJudulTotalDiskonDT As Label --%>
<%-- TODO: lblTotalDiskonDT As TextBox --%>
<%-- TODO: lblHdDiskonPc As Label --%>
<%-- TODO: txtHdDiskonPc As TextBox --%>
<%-- TODO: lblHdDiskonRp As Label --%>
<%-- TODO: txtHdDiskonRp As TextBox --%>
<%-- TODO: lblPPn As Label --%>
<%-- TODO: txtPPn As TextBox --%>
<%-- TODO: lblMaterai As Label --%>
<%-- TODO: txtMaterai As TextBox --%>
<%-- TODO: lblJudulTotalAkhir As Label --%>
<%-- TODO: lblTotalAkhir As TextBox --%>
<%-- TODO: lblCur1 As Label --%>
<%-- TODO: lblCur2 As Label --%>
<%-- TODO: lblCur3 As Label --%>
<%-- TODO: lblCur4 As Label --%>
<%-- TODO: lblCur5 As Label --%>
<%-- TODO: lblCur6 As Label --%>
<%-- TODO: ValidationSummary As ValidationSummary --%>
<%-- TODO: btnSalinRetur As Button --%>
<%-- TODO: panelSalinRetur As Panel --%>
<%-- TODO: btnSaveRetur As Button --%>
<%-- TODO: btnCancel As Button --%>
<%-- TODO: gridSalinPembelian As DataGrid --%>
<%-- TODO: pnlPosting As Panel --%>
<%-- TODO: lblError As Label --%>
<%-- TODO: btnCetakReturPTTanpaHarga As Button --%>
<%-- TODO: btnCetakReturPTDenganHarga As Button --%>
<%-- TODO: btnRightPanelPrint As ImageButton --%>
<%-- TODO: rdbCetakan As RadioButtonList --%>
<%-- TODO: txtJmlLabel As TextBox --%>
</form>
</body>
</html>
