<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Stock.Inisialisasi.inisialisasi" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Inisialisasi Stock</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Inisialisasi Stock</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlMesage" runat="server"><asp:Label ID="lblMessage" runat="server" /></asp:Panel>
<table>
<tr><td>Tanggal</td><td><asp:Label ID="lblTgl" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" />
    <asp:Label ID="lblNamaGudang" runat="server" />
    <asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" />
    <asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td></td><td><asp:Button ID="btnItemStock" runat="server" Text="Tampilkan Item" CausesValidation="false" /> <asp:Button ID="btnSave" runat="server" Text="Simpan" /></td></tr>
</table>
<asp:Panel ID="pnlGrid" runat="server">
<%-- Mono's DataList fails on a later postback when the page's first DataBind found it without a data
     source, so that first bind gets an empty list (a list the code assigns is kept). --%>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand" DataSource='<%# If(listSearch.DataSource, New Object() {}) %>'>
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CausesValidation="false" CommandName='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(0) %>' /></ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="gridInisialisasi" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdBarang">
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah Item</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /><asp:Label ID="_lblKdBarang" runat="server" Visible="false" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang" SortExpression="nmdesc1"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblQtyDist" runat="server" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /><asp:Label ID="_lblFaktor" runat="server" Visible="false" Text='<%# Eval("faktor") %>' /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Gudang / Lokasi"><ItemTemplate><asp:Label ID="_lblKdGudang" runat="server" Text='<%# Eval("kdGudang") %>' /> / <asp:Label ID="_lblKdLokasi" runat="server" Text='<%# Eval("kdLokasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Posting"><ItemTemplate><asp:CheckBox ID="_chkPosting" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("posting")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:LinkButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false">Hapus</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="pnlCheckItem" runat="server">
<asp:DataGrid ID="gridCheckItem" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:TextBox ID="txtQty" runat="server" Text="0" />
<asp:CompareValidator ID="cvQtyGrid" runat="server" ControlToValidate="txtQty" Operator="DataTypeCheck" Type="Double" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic">*</asp:CompareValidator></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="panelAddNewRow" runat="server">
<table>
<tr><td><asp:LinkButton ID="lblFldKdBarang" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td><td><asp:TextBox ID="txtFldKdBarang" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:RequiredFieldValidator ID="rfvFldKdBarang" runat="server" ControlToValidate="txtFldKdBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
    <asp:TextBox ID="txtFldCounter" runat="server" Visible="false" /></td></tr>
<tr><td>Nama Barang</td><td><asp:TextBox ID="txtFldNmItem" runat="server" ReadOnly="true" /> <asp:CheckBox ID="chkNonStock" runat="server" Text="Non Stock" Enabled="false" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="txtFldQtyDist" runat="server" />
    <asp:RequiredFieldValidator ID="rfvFldQtyDist" runat="server" ControlToValidate="txtFldQtyDist" ErrorMessage="Kuantitas harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Satuan</td><td><asp:TextBox ID="txtSatuan" runat="server" ReadOnly="true" /> Faktor <asp:TextBox ID="txtFldFaktor" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
