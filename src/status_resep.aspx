<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.StatusResep" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Status Resep</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="frmStatRsp" runat="server">
<telerik:RadMenu ID="RadMenu" runat="server" IncludeStyleBlock="false" />
<h3>Status Resep</h3>
<asp:Panel ID="panelgridRinci" runat="server">
<table>
<tr><td>Tanggal Resep</td><td><uc:calendarModule2 ID="calTglResep" runat="server" /></td></tr>
<tr><td>Asal Pasien</td><td><asp:DropDownList ID="ddlAsalPasien" runat="server" AutoPostBack="true">
<asp:ListItem Value="" Text="Semua" /><asp:ListItem Value="FM" Text="Bebas" /><asp:ListItem Value="RJ" Text="Rawat Jalan" />
<asp:ListItem Value="RI" Text="Rawat Inap" /><asp:ListItem Value="RD" Text="Rawat Darurat" /></asp:DropDownList>
<asp:LinkButton ID="lbtnRefreshResep" runat="server" CausesValidation="false">Refresh</asp:LinkButton></td></tr>
</table>
<h4>Resep Masuk</h4>
<asp:DataGrid ID="gridApprovedResep" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<Columns>
<asp:TemplateColumn HeaderText="No. Resep"><ItemTemplate><asp:Label ID="_lblNoRsp" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Asal"><ItemTemplate><asp:Label ID="_lblAppID" runat="server" Text='<%# Eval("AppID") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nocm" HeaderText="No. RM" />
<asp:BoundColumn DataField="tglresep" HeaderText="Tanggal" DataFormatString="{0:dd-MM-yyyy}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnProcess" runat="server" CommandName="_Process" CausesValidation="false">Proses</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<h4>Resep Diproses</h4>
<asp:DataGrid ID="gridOnProgressedResep" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<Columns>
<asp:TemplateColumn HeaderText="No. Resep"><ItemTemplate><asp:Label ID="_lblNoRsp" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Asal"><ItemTemplate><asp:Label ID="_lblAppID" runat="server" Text='<%# Eval("AppID") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nocm" HeaderText="No. RM" />
<asp:BoundColumn DataField="tglresep" HeaderText="Tanggal" DataFormatString="{0:dd-MM-yyyy}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnDone" runat="server" CommandName="_Done" CausesValidation="false">Selesai</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<h4>Resep Selesai</h4>
<asp:DataGrid ID="gridCompletedResep" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<Columns>
<asp:TemplateColumn HeaderText="No. Resep"><ItemTemplate><asp:Label ID="_lblNoRsp" runat="server" Text='<%# Eval("noresep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Asal"><ItemTemplate><asp:Label ID="_lblAppID" runat="server" Text='<%# Eval("AppID") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nocm" HeaderText="No. RM" />
<asp:BoundColumn DataField="tglresep" HeaderText="Tanggal" DataFormatString="{0:dd-MM-yyyy}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnTaken" runat="server" CommandName="_Taken" CausesValidation="false">Diambil</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
</form>
</body>
</html>
