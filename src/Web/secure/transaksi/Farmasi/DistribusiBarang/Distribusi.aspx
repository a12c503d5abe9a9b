<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.DistribusiBarang.Distribusi" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Distribusi Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Distribusi Barang</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnlPosting" runat="server"><b>SUDAH DIPOSTING (APPROVED)</b></asp:Panel>
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lbtnNoDistribusi" runat="server" CausesValidation="false">No. Distribusi</asp:LinkButton></td><td><asp:TextBox ID="txtNodistribusi" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:RequiredFieldValidator ID="rfvNodistribusi" runat="server" ControlToValidate="txtNodistribusi" ErrorMessage="No. distribusi harus diisi" Display="Dynamic" Enabled="false" />
    <asp:CheckBox ID="chkPosting" runat="server" Text="Posting" Enabled="false" /></td>
    <td>Tanggal</td><td><asp:TextBox ID="txtTanggal" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
<tr><td>Tipe</td><td><asp:DropDownList ID="ddlTipe" runat="server" /> <asp:TextBox ID="txtTipe" runat="server" ReadOnly="true" /></td>
    <td>Keterangan</td><td><asp:DropDownList ID="ddlKeterangan" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang1" runat="server" CausesValidation="false">Gudang Asal</asp:LinkButton></td><td><asp:TextBox ID="txtGudang1" runat="server" AutoPostBack="true" MaxLength="5" /> <asp:TextBox ID="lblGudang1" runat="server" ReadOnly="true" />
    <asp:RequiredFieldValidator ID="rfvGudang1" runat="server" ControlToValidate="txtGudang1" ErrorMessage="Gudang asal harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
    <td><asp:Label ID="lblLokasi1" runat="server" Text="Lokasi Asal" /></td><td><asp:DropDownList ID="ddlLokasi1" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang2" runat="server" CausesValidation="false">Gudang Tujuan</asp:LinkButton></td><td><asp:TextBox ID="txtGudang2" runat="server" AutoPostBack="true" MaxLength="5" /> <asp:TextBox ID="lblGudang2" runat="server" ReadOnly="true" />
    <asp:RequiredFieldValidator ID="rfvGudang2" runat="server" ControlToValidate="txtGudang2" ErrorMessage="Gudang tujuan harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td>
    <td><asp:Label ID="lblLokasi2" runat="server" Text="Lokasi Tujuan" /></td><td><asp:DropDownList ID="ddlLokasi2" runat="server" /></td></tr>
</table>
<asp:Button ID="btnCLDistribusi" runat="server" Text="Pilih Barang" /> <asp:Button ID="btnCLDistribusi2" runat="server" Text="Pilih Barang Lokasi Asal" />
<asp:DataGrid ID="gridDistribusiDt" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="lbtnQuickPicks" runat="server" CommandName="_QuickPicks">Pilih Cepat</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("kdBarang") %>' /><asp:Label ID="_lblNodistribusi" runat="server" Visible="false" Text='<%# Eval("nodistribusi") %>' /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# Eval("counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang"><ItemTemplate><asp:Label ID="_lblNmItem" runat="server" Text='<%# Eval("nmdesc1") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblQtyDist" runat="server" Text='<%# Eval("qty") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# Eval("faktor") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# Eval("expired") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas Diminta"><ItemTemplate><asp:Label ID="_lblQtyMinta" runat="server" Text='<%# Eval("qtyminta") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
<asp:Panel ID="panelDistribusiAddNewRow" runat="server">
<table>
<tr><td><asp:LinkButton ID="lblFldKdBarang" runat="server" CausesValidation="false">Kode Barang</asp:LinkButton></td><td><asp:TextBox ID="txtFldKdBarang" runat="server" AutoPostBack="true" MaxLength="10" />
    <asp:TextBox ID="txtFldNmItem" runat="server" ReadOnly="true" /> <asp:CheckBox ID="chkNonStock" runat="server" Text="Non Stock" Enabled="false" />
    <asp:TextBox ID="txtFldCounter" runat="server" Visible="false" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="txtFldQtyDist" runat="server" /> <asp:DropDownList ID="ddlSatuan" runat="server" AutoPostBack="true" /> Faktor <asp:TextBox ID="txtFldFaktor" runat="server" ReadOnly="true" />
    Stock <asp:Label ID="AddNewRow_QtyStock" runat="server" /> <asp:Label ID="lblError" runat="server" ForeColor="Red" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnExpired" runat="server" CausesValidation="false">Expired</asp:LinkButton></td><td><asp:TextBox ID="txtFldExpired" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvFldKdBarang" runat="server" ControlToValidate="txtFldKdBarang" ErrorMessage="Kode barang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvFldQtyDist" runat="server" ControlToValidate="txtFldQtyDist" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:Button ID="DistribusiDt_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="DistribusiDt_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="PanelCLDistribusi" runat="server">
<asp:ValidationSummary ID="ValidationSummarySalin" runat="server" />
<asp:RequiredFieldValidator ID="rfvKode" runat="server" ControlToValidate="ddlLokasi2" ErrorMessage="Lokasi tujuan harus diisi" Display="Dynamic" />
<%-- Mono's DataList fails on a later postback when the page's first DataBind found it without a data
     source, so that first bind gets an empty list (a list the code assigns is kept). --%>
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand" DataSource='<%# If(listSearch.DataSource, New Object() {}) %>'>
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CausesValidation="false" CommandName='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(0) %>' /></ItemTemplate>
</asp:DataList>
<asp:LinkButton ID="lbtnAll" runat="server" CausesValidation="false">Semua</asp:LinkButton>
<asp:DataGrid ID="GridCLDistribusi" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Barang" SortExpression="kdBarang"><ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Barang" SortExpression="nmdesc1"><ItemTemplate><%# Eval("nmdesc1") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Stock"><ItemTemplate><asp:TextBox ID="txtQtySisaCek" runat="server" ReadOnly="true" Text='<%# Eval("saldo") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas"><ItemTemplate><asp:TextBox ID="txtQtySisa" runat="server" Text="0" />
<asp:CompareValidator ID="cvQtyGrid" runat="server" ControlToValidate="txtQtySisa" Operator="DataTypeCheck" Type="Double" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic">*</asp:CompareValidator>
<asp:CompareValidator ID="cvQtyGrid2" runat="server" ControlToValidate="txtQtySisa" ControlToCompare="txtQtySisaCek" Operator="LessThanEqual" Type="Double" ErrorMessage="Kuantitas melebihi stock" Display="Dynamic">*</asp:CompareValidator></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# Eval("satuankc") %>' /><asp:Label ID="_lblSatuanKc" runat="server" Visible="false" Text='<%# Eval("satuankc") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSaveDistribusi" runat="server" Text="Simpan Distribusi" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<p>Cetak: <asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="ctkRincianTransaksi" Selected="True">Rincian Transaksi</asp:ListItem></asp:RadioButtonList>
Jumlah Label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" /></p>
</form>
</body>
</html>
