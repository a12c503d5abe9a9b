<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ProsesROP_List" %>
<asp:Panel ID="SectionPanel" runat="server">
<asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" /> <asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" />
<asp:DataGrid ID="gridReorderPO" runat="server" AutoGenerateColumns="false" DataKeyField="kdbarang" AllowSorting="true" AllowPaging="true" PageSize="50">
<Columns>
<asp:TemplateColumn HeaderText="Pesan"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Item" SortExpression="kdbarang" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" SortExpression="nmbarang" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:DropDownList ID="_ddlSatuan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty Pesan"><ItemTemplate><asp:TextBox ID="txtQtyPesan" runat="server" Columns="8" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier"><ItemTemplate><asp:TextBox ID="txtPBF" runat="server" Columns="30" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" />
<asp:LinkButton ID="btnAddNewRow" runat="server" Visible="false">Tambah</asp:LinkButton>
</asp:Panel>
