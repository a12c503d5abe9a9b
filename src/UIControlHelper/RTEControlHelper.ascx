<%@ Control Language="vb" AutoEventWireup="false" Inherits="UIControlHelper.RTEControlHelper" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<telerik:RadEditor ID="txtHtmlContent" runat="server" TextMode="MultiLine" />
<telerik:RadEditor ID="RadEditor1" runat="server" TextMode="MultiLine" />
<asp:Literal ID="txtHtmlContentReadOnly" runat="server" />
