<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.ApprovalPemesanan" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Approval Pemesanan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Approval Pemesanan</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlApprovalList" runat="server">
<asp:CheckBox ID="chkALL" runat="server" AutoPostBack="true" Text="Semua supplier" />
<asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton>
<asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="txtnmSupplier" runat="server" ReadOnly="true" Columns="40" />
<asp:TextBox ID="lblNamaSupplier" runat="server" Visible="false" />
<asp:Button ID="btnPreview" runat="server" Text="Tampilkan" />
<asp:DataGrid ID="gridMaintSP" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Approve"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. PO" SortExpression="nopesan"><ItemTemplate><asp:Label ID="_lblNoPesan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nopesan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tanggal" SortExpression="tglpesan"><ItemTemplate><asp:Label ID="_lblTanggal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "tglpesan", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Supplier" SortExpression="nmsupplier"><ItemTemplate><asp:Label ID="_lblKdSupplier" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmsupplier") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" SortExpression="nmbarang" />
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" />
<asp:TemplateColumn HeaderText="Qty"><ItemTemplate><asp:TextBox ID="_lblQtyTerima" runat="server" Columns="8" Text='<%# DataBinder.Eval(Container.DataItem, "qtyawal") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:TextBox ID="_lblHargaTerima" runat="server" Columns="12" Text='<%# DataBinder.Eval(Container.DataItem, "hargaawal", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 1 (%)"><ItemTemplate><asp:TextBox ID="_lblDiskonTerima1" runat="server" Columns="6" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc1awal", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 2 (%)"><ItemTemplate><asp:TextBox ID="_lblDiskonTerima2" runat="server" Columns="6" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc2awal", "{0:0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="pnlApprovalConfirmation" runat="server" Visible="false">
<asp:DataGrid ID="grdApprovalConfirmation" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="No. PO"><ItemTemplate><asp:Label ID="_lblNoPesan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nopesan") %>' /><asp:Label ID="_lblCounters" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "counters") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="tglpesan" HeaderText="Tanggal" />
<asp:BoundColumn DataField="nmsupplier" HeaderText="Supplier" />
<asp:BoundColumn DataField="nilai" HeaderText="Nilai" DataFormatString="{0:#,##0.00}" />
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnCetakDenganHarga" runat="server" CommandName="_cetakDenganHarga" CausesValidation="false">Cetak dengan harga</asp:LinkButton>
<asp:LinkButton ID="_lbtnCetakTanpaHarga" runat="server" CommandName="_cetakTanpaHarga" CausesValidation="false">Cetak tanpa harga</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnDoneConfirmation" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
