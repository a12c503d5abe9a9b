<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.ReturResep.ReturResep.returBebas" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>returBebas</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lbtnNoBukti" runat="server" />
<asp:TextBox ID="txtNoBukti" runat="server" />
<asp:LinkButton ID="lbtnNoResep" runat="server" />
<asp:TextBox ID="txtNoResep" runat="server" />
<asp:RequiredFieldValidator ID="rfvNoResep" runat="server" ControlToValidate="txtNoResep" ErrorMessage="NoResep harus diisi" Display="Dynamic" />
<asp:CheckBox ID="chkObatBebas" runat="server" />
<asp:TextBox ID="txtTanggal" runat="server" />
<asp:Label ID="lbtnNamaPasienInfo" runat="server" />
<asp:Label ID="lbtnNamaPasien" runat="server" />
<asp:Label ID="lbtnAlamat" runat="server" />
<asp:Label ID="lbtnTglLahir" runat="server" />
<asp:Label ID="lblDokter" runat="server" />
<asp:TextBox ID="txtKodeDokter" runat="server" />
<asp:TextBox ID="lblNamaDokter" runat="server" />
<asp:Label ID="lblDokterLuar" runat="server" />
<asp:TextBox ID="txtDokterLuar" runat="server" />
<asp:LinkButton ID="lbtnGudang" runat="server" />
<asp:TextBox ID="txtKodeGudang" runat="server" />
<asp:TextBox ID="lblNamaGudang" runat="server" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" />
<asp:Label ID="lblLokasi" runat="server" />
<asp:DropDownList ID="ddlLokasi" runat="server" />
<asp:TextBox ID="txtCounter" runat="server" />
<asp:LinkButton ID="lbtnKodeBarang" runat="server" />
<asp:TextBox ID="AddNewRow_txtKodeBarang" runat="server" />
<asp:RequiredFieldValidator ID="rfv_AddNewRow_txtKodeBarang" runat="server" ControlToValidate="TODO" ErrorMessage="_AddNewRow_txtKodeBarang harus diisi" Display="Dynamic" />
<asp:Label ID="AddNewRow_lblNamaBarang" runat="server" />
<asp:TextBox ID="AddNewRow_txtJumlahObat" runat="server" />
<asp:Label ID="AddNewRow_QtyResep" runat="server" />
<asp:Label ID="lblError" runat="server" />
<asp:TextBox ID="AddNewRow_Satuan" runat="server" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="TODO" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvJumlahObat" runat="server" ControlToValidate="TODO" ErrorMessage="JumlahObat harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:TextBox ID="AddNewRow_TglExpired" runat="server" />
<asp:TextBox ID="AddNewRow_txtHarga" runat="server" />
<asp:TextBox ID="AddNewRow_txtSelisih" runat="server" />
<asp:TextBox ID="AddNewRow_txtEmbalaceR" runat="server" />
<asp:TextBox ID="AddNewRow_txtEmbalaceO" runat="server" />
<asp:TextBox ID="AddNewRow_txtDiskon" runat="server" />
<asp:DropDownList ID="AddNewRow_ddlUangR" runat="server" />
<asp:Label ID="AddNewRow_lblUangR" runat="server" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="TODO" ErrorMessage="Harga harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvSelisih" runat="server" ControlToValidate="TODO" ErrorMessage="Selisih harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:TextBox ID="AddNewRow_txtTotal" runat="server" />
<asp:Button ID="btnAddNewRow" runat="server" />
<asp:Button ID="btnDone" runat="server" />
<asp:Panel ID="panelReturRspAddNewRow" runat="server" />
<asp:DataGrid ID="gridReturResep" runat="server" />
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:Label ID="lblJudulTotal" runat="server" />
<asp:TextBox ID="lblTotal" runat="server" />
<asp:TextBox ID="lblPPn" runat="server" />
<asp:Label ID="lblKetPPn" runat="server" />
<asp:TextBox ID="lblTotalAftPPn" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server" />
<asp:Panel ID="panelSalinRetur" runat="server" />
<asp:Button ID="btnSalinRetur" runat="server" />
<asp:Button ID="btnSaveRetur" runat="server" />
<asp:Button ID="btnCancel" runat="server" />
<asp:DataGrid ID="gridSalinRetur" runat="server" />
<asp:CompareValidator ID="cvQty" runat="server" ControlToValidate="TODO" ErrorMessage="Qty harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvQty2" runat="server" ControlToValidate="TODO" ErrorMessage="Qty2 harus diisi" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:ValidationSummary ID="ValidationSummarySalin" runat="server" />
<asp:Panel ID="pnlPosting" runat="server" />
<asp:CheckBox ID="chkPosting" runat="server" />
<asp:CheckBox ID="chkPPn" runat="server" />
<asp:DropDownList ID="ddlJenisPenjualan" runat="server" />
<asp:DropDownList ID="ddlAlsRetur" runat="server" />
<asp:DropDownList ID="ddlJenisRetur" runat="server" />
<asp:Button ID="btnUnposting" runat="server" />
<%-- TODO: btnRightPanelPrint As ImageButton --%>
<asp:RadioButtonList ID="rdbCetakan" runat="server" />
<%-- TODO: txtJmlLabel As TextBox --%>
</form>
</body>
</html>
