<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI.ResepRi_SelReg2" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Resep Rawat Inap (2)</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Resep Rawat Inap (2)</h3>
<table>
<tr><td><asp:RadioButton ID="rbtnTgl" runat="server" GroupName="jf" Text="Tanggal" /></td><td><uc:calendarModule2 ID="calTanggal" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbtnReg" runat="server" GroupName="jf" Text="No. Registrasi" /></td><td><asp:TextBox ID="txtNoReg" runat="server" AutoPostBack="true" /> <asp:Label ID="lblNama" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbtnRsp" runat="server" GroupName="jf" Text="No. Resep" /></td><td><asp:TextBox ID="txtNoResep" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbtnAll" runat="server" GroupName="jf" Text="Semua" /></td><td></td></tr>
</table>
<asp:Button ID="btnOk" runat="server" Text="OK" />
</form>
</body>
</html>
