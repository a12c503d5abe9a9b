<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.ReOrderPO_Statis" %>
<asp:Panel ID="SectionPanel" runat="server">
<b><asp:Label ID="SectionHeaderCaption_KodeLokasi" runat="server" /> <asp:Label ID="SectionHeaderCaption_NamaLokasi" runat="server" /></b>
<asp:DataGrid ID="gridReorderPO" runat="server" AutoGenerateColumns="false" AllowSorting="true" DataKeyField="kdbarang">
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /><asp:CheckBox ID="_chkSrop" runat="server" Checked='<%# Eval("srop") %>' Visible="false" /><asp:Label ID="_lblKdGudang" runat="server" Text='<%# Eval("kdgudang") %>' Visible="false" /><asp:Label ID="_lblKdLokasi" runat="server" Text='<%# Eval("kdlokasi") %>' Visible="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Min / Max"><ItemTemplate><asp:Label ID="_lblStockMin" runat="server" Text='<%# Eval("stockmin") %>' /> / <asp:Label ID="_lblStockMax" runat="server" Text='<%# Eval("stockmax") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Lead Time"><ItemTemplate><asp:Label ID="_lblLeadTime" runat="server" Text='<%# Eval("leadtime") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Buffer / ST"><ItemTemplate><asp:Label ID="_lblSS" runat="server" Text='<%# Eval("buffer") %>' /> / <asp:Label ID="_lblST" runat="server" Text='<%# Eval("stime") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Rata-rata"><ItemTemplate><asp:Label ID="_lblAVG" runat="server" Text='<%# Eval("avg") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Saldo / Semua"><ItemTemplate><asp:Label ID="_lblSaldo" runat="server" Text='<%# Eval("saldo") %>' /> / <asp:Label ID="_lblSaldoAll" runat="server" Text='<%# Eval("saldoall") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Outstanding PO / PP"><ItemTemplate><asp:Label ID="_lblOutStandingPO" runat="server" Text='<%# Eval("onorder") %>' /> / <asp:Label ID="_lblOutStandingPP" runat="server" Text='<%# Eval("onrequest") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="ROP" SortExpression="rop"><ItemTemplate><asp:Label ID="_lblROP" runat="server" Text='<%# Eval("rop") %>' /> <asp:Label ID="_lblSatuanKcl" runat="server" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Pesan"><ItemTemplate><asp:TextBox ID="txtQtyPesan" runat="server" Columns="6" Text='<%# Eval("qtypesan") %>' /> <asp:Label ID="_lblSatuanBsr" runat="server" Text='<%# Eval("satuanbsr") %>' /> x <asp:Label ID="_lblFaktor" runat="server" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier"><ItemTemplate><asp:TextBox ID="txtPBF" runat="server" Text='<%# Eval("pbf") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Label ID="SectionFooterCaption" runat="server" /> <asp:LinkButton ID="btnAddNewRow" runat="server" Visible="false" />
</asp:Panel>
