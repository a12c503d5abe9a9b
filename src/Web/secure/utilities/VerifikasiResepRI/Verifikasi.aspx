<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.utilities.VerifikasiResepRI.Verifikasi" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Verifikasi Resep Rawat Inap</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Verifikasi Resep Rawat Inap</h3>
<table>
<tr><td>Periode</td><td><uc:calendarModule2 ID="caltglawal" runat="server" /> s/d <uc:calendarModule2 ID="caltglakhir" runat="server" /> <asp:LinkButton ID="lBtnRefresh" runat="server">Tampilkan</asp:LinkButton></td></tr>
<tr><td>Status</td><td><asp:DropDownList ID="ddlpilihan" runat="server" AutoPostBack="true" /></td></tr>
</table>
<h4>Resep</h4>
<asp:DataGrid ID="gridResep" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Resep" SortExpression="noresep"><ItemTemplate><asp:Label ID="_lblNoResep" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="tglresep" HeaderText="Tanggal" SortExpression="tglresep" DataFormatString="{0:dd-MM-yyyy}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="__lbtnResepDt" runat="server" CommandName="__ResepDt">Detail</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<h4>Retur</h4>
<asp:DataGrid ID="gridRetur" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Retur" SortExpression="nobukti"><ItemTemplate><asp:LinkButton ID="__lbtnNoRetur" runat="server" CommandName="__ReturDt" Text='<%# Eval("nobukti") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="tgtrans" HeaderText="Tanggal" SortExpression="tgtrans" DataFormatString="{0:dd-MM-yyyy}" />
</Columns>
</asp:DataGrid>
<asp:Button ID="btnProses" runat="server" Text="Verifikasi" />
<asp:Label ID="lblKeterangan" runat="server" Text="Verifikasi selesai." />
</form>
</body>
</html>
