<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.List_PemakaianBarang_RJ" %>
<div class="section">
<b><asp:Label ID="SectionHeaderCaption_KodePelayanan" runat="server" /> <asp:Label ID="SectionHeaderCaption_NamaPelayanan" runat="server" /></b>
(ID <asp:Label ID="SectionHeaderCaption_IDPakaiOBat" runat="server" />)
<asp:LinkButton ID="btnAddNewRow" runat="server" CausesValidation="false">Tambah Barang</asp:LinkButton>
<asp:DataGrid ID="gridItems" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Kode Barang"><ItemTemplate><asp:LinkButton ID="_lbtnSelect" runat="server" CommandName="select" CausesValidation="false"><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("KDBarang") %>' /></asp:LinkButton><asp:Label ID="_lblIDPakaiObat" runat="server" Visible="false" Text='<%# Eval("IDPakaiObat") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:Label ID="_lblQty" runat="server" Text='<%# Eval("Qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" />
<asp:Button ID="btnPostingItem" runat="server" Text="Posting" CausesValidation="false" />
</div>
