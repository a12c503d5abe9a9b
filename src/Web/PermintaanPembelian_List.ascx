<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.PermintaanPembelian_List" %>
<asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" />
<asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" />
<asp:DataGrid ID="gridPermintaanPembelian" runat="server" />
<asp:Label ID="SectionFooterCaption" runat="server" />
<asp:Panel ID="SectionPanel" runat="server" />
