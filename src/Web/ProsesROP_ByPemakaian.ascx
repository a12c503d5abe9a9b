<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ProsesROP_ByPemakaian" %>
<asp:Panel ID="SectionPanel" runat="server">
<asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" /> <asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" />
<asp:DataGrid ID="gridReorderPO" runat="server" AutoGenerateColumns="false" DataKeyField="kdBarang">
<Columns>
<asp:TemplateColumn HeaderText="Pesan"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdBarang" HeaderText="Kode Item" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" />
<asp:BoundColumn DataField="pemakaian" HeaderText="Pemakaian" DataFormatString="{0:#,##0.00}" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:DropDownList ID="_ddlSatuan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty Pesan"><ItemTemplate><asp:TextBox ID="txtQtyPesan" runat="server" Columns="8" Text='<%# DataBinder.Eval(Container.DataItem, "pemakaian") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan Besar"><ItemTemplate><asp:Label ID="_lblSatuanBsr" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuanbs") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier"><ItemTemplate><asp:TextBox ID="txtPBF" runat="server" Columns="30" Text='<%# If(Convert.ToString(DataBinder.Eval(Container.DataItem, "kdsupplier")).Trim() = "", "UNDEFINED", Convert.ToString(DataBinder.Eval(Container.DataItem, "nmsupplier")).Trim()) & " [" & Convert.ToString(DataBinder.Eval(Container.DataItem, "kdsupplier")).Trim() & "]" %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" />
<asp:LinkButton ID="btnAddNewRow" runat="server" Visible="false">Tambah</asp:LinkButton>
</asp:Panel>
