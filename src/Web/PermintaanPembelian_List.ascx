<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.PermintaanPembelian_List" %>
<asp:Panel ID="SectionPanel" runat="server">
<asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" /> <asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" />
<asp:DataGrid ID="gridPermintaanPembelian" runat="server" AutoGenerateColumns="false" DataKeyField="kdbarang">
<Columns>
<asp:TemplateColumn HeaderText="PO"><ItemTemplate><asp:CheckBox ID="_chkPO" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Item" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:DropDownList ID="_ddlSatuan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty Minta"><ItemTemplate><asp:TextBox ID="txtQtyMinta" runat="server" Columns="8" Text='<%# DataBinder.Eval(Container.DataItem, "qtyminta") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" />
</asp:Panel>
