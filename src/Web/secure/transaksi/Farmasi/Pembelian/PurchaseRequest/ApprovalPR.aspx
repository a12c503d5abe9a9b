<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest.ApprovalPR" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Approval Permintaan Pembelian</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Approval Permintaan Pembelian</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
Tanggal <asp:Label ID="lblTgl" runat="server" />
Gudang <asp:DropDownList ID="ddlGudang" runat="server" AutoPostBack="true" />
<asp:Panel ID="pnlGrid" runat="server">
<asp:DataGrid ID="gridPermintaanPembelian" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Approve"><ItemTemplate><asp:CheckBox ID="_chkApp" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tutup"><ItemTemplate><asp:CheckBox ID="_chkTutup" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. PR" SortExpression="nominta"><ItemTemplate><asp:Label ID="_lblNoMinta" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nominta") %>' /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="tglminta" HeaderText="Tanggal" SortExpression="tglminta" DataFormatString="{0:dd-MM-yyyy}" />
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Item" SortExpression="kdbarang" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" SortExpression="nmbarang" />
<asp:TemplateColumn HeaderText="Qty Minta"><ItemTemplate><asp:TextBox ID="txtQtyMinta" runat="server" Columns="8" Text='<%# DataBinder.Eval(Container.DataItem, "qtyminta") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" />
<asp:TemplateColumn HeaderText="Supplier"><ItemTemplate><asp:TextBox ID="TxtSupplier" runat="server" Columns="30" Text='<%# If(Convert.ToString(DataBinder.Eval(Container.DataItem, "kdsupplier")).Trim() = "", "UNDEFINED", Convert.ToString(DataBinder.Eval(Container.DataItem, "nmsupplier")).Trim()) & " [" & Convert.ToString(DataBinder.Eval(Container.DataItem, "kdsupplier")).Trim() & "]" %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnApprovalPR" runat="server" Text="Simpan Approval" />
</asp:Panel>
<asp:Panel ID="pnlMessage" runat="server">
<asp:Label ID="lblMessage" runat="server" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" />
</asp:Panel>
</form>
</body>
</html>
