<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.reorderdistribusi_List" %>
<asp:Panel ID="SectionPanel" runat="server">
<asp:DataGrid ID="grdRODistribusi" runat="server" AutoGenerateColumns="true" />
<asp:Label ID="SectionFooterCaption" runat="server" />
</asp:Panel>
