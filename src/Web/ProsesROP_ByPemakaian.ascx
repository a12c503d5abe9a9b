<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ProsesROP_ByPemakaian" %>
<asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" />
<asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" />
<asp:DataGrid ID="gridReorderPO" runat="server" />
<asp:Label ID="SectionFooterCaption" runat="server" />
<asp:LinkButton ID="btnAddNewRow" runat="server" />
<asp:Panel ID="SectionPanel" runat="server" />
