<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.Permintaan.PermintaanBarang" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Permintaan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Permintaan Barang</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<asp:Panel ID="pnlposting" runat="server"><b>SUDAH DIPOSTING</b> <asp:Button ID="btnUnposting" runat="server" Text="Batal Posting" CausesValidation="false" /></asp:Panel>
<table>
<tr><td><asp:LinkButton ID="lbtnNoBukti" runat="server" CausesValidation="false">No. Bukti</asp:LinkButton></td><td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:CheckBox ID="chkPosting" runat="server" Text="Posting" Enabled="false" /></td>
    <td>Tanggal</td><td><uc:calendarModule2 ID="calTglMinta" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" />
    <asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
    <td colspan="2"><asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td>
    <td>Bagian</td><td><asp:DropDownList ID="ddlPemakai" runat="server" /></td></tr>
<tr><td>Deskripsi</td><td><asp:DropDownList ID="ddlDeskripsi" runat="server" /></td>
    <td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" MaxLength="200" /></td></tr>
</table>
<asp:Button ID="btnCLPermintaan" runat="server" Text="Pilih Barang" />
<asp:DataGrid ID="gridPermintaan" runat="server" AutoGenerateColumns="false" AllowSorting="true" DataKeyField="counter">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="__edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="lbtnQuickPicks" runat="server" CommandName="_QuickPicks">Pilih Cepat</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# Eval("kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="panelPermintaanAddNewRow" runat="server">
<table>
<tr><td>Kelompok Item</td><td><asp:DropDownList ID="ddlLineItem" runat="server" AutoPostBack="true" /> <asp:Label ID="lblKodeLine" runat="server" />
    <asp:CheckBox ID="chkItemBalanceOnly" runat="server" Text="Hanya item yang ada saldonya" AutoPostBack="true" Checked="true" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td><td><asp:TextBox ID="txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:TextBox ID="txtNamaItem" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtCounter" runat="server" Visible="false" /></td></tr>
<tr><td>Jenis Item</td><td><asp:TextBox ID="txtJenisItem" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="txtKuantitas" runat="server" /> <asp:DropDownList ID="ddlSatuan" runat="server" AutoPostBack="true" /> Faktor <asp:TextBox ID="txtFaktor" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvKodeItem" runat="server" ControlToValidate="txtKodeItem" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvtxtKuantitas" runat="server" ControlToValidate="txtKuantitas" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="txtKuantitas" Operator="DataTypeCheck" Type="Double" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="txtKuantitas" Operator="GreaterThan" ValueToCompare="0" Type="Double" ErrorMessage="Kuantitas harus lebih dari 0" Display="Dynamic" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
<asp:Panel ID="panelInfopermintaanbarangbelumproses" runat="server">
<asp:Label ID="lblInfopermintaanbarangbelumproses" runat="server" Text="Permintaan barang ini yang belum diproses:" />
<asp:DataGrid ID="griditembelumproses" runat="server" AutoGenerateColumns="false">
<Columns><asp:BoundColumn DataField="nominta" HeaderText="No. Permintaan" /><asp:BoundColumn DataField="qty" HeaderText="Kuantitas" /><asp:BoundColumn DataField="satuan" HeaderText="Satuan" /></Columns>
</asp:DataGrid>
</asp:Panel>
</asp:Panel>
<asp:Panel ID="PanelCLPermintaan" runat="server">
<%-- Mono's DataList fails on a later postback when the page's first DataBind found it without a data
     source, so that first bind gets an empty list (a list the code assigns is kept). --%>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand" DataSource='<%# If(listSearch.DataSource, New Object() {}) %>'>
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CausesValidation="false" CommandName='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(0) %>' /></ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="gridCLPermintaan" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdBarang") %>' /><asp:Label ID="_lblKdLine" runat="server" Visible="false" Text='<%# Eval("kdLine") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang" SortExpression="nmdesc1"><ItemTemplate><%# Eval("nmdesc1") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:TextBox ID="txtQtySisa" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuankc") %>' /><asp:Label ID="_lblSatuanKc" runat="server" Visible="false" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSavePermintaan" runat="server" Text="Simpan Permintaan" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<p>Cetak: <asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="ctkPermintaanBarang" Selected="True">Permintaan Barang</asp:ListItem></asp:RadioButtonList>
Jumlah Label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" /></p>
</form>
</body>
</html>
