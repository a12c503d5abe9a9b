<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.ReturPembelian.returPemb" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Retur Pembelian ke Supplier</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Retur Pembelian ke Supplier</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:ValidationSummary ID="ValidationSummaryNilai" runat="server" ValidationGroup="nilai" />
<asp:Label ID="lblError" runat="server" ForeColor="Red" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoRetur" runat="server" CausesValidation="false">No. Retur</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoRetur" runat="server" AutoPostBack="true" MaxLength="10" /> Tanggal <asp:TextBox ID="txtTglRetur" runat="server" Columns="10" MaxLength="10" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnNoBPB" runat="server" CausesValidation="false">No. Penerimaan</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoBPB" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:RequiredFieldValidator ID="rfvNoBPB" runat="server" ControlToValidate="txtNoBPB" ValidationGroup="nilai" ErrorMessage="No. penerimaan harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeSupplier" runat="server" MaxLength="10" /> <asp:Label ID="lblNamaSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ValidationGroup="nilai" ErrorMessage="Supplier harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td colspan="2"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td>
<td><asp:TextBox ID="txtGudang" runat="server" AutoPostBack="true" MaxLength="5" Columns="6" /> <asp:TextBox ID="lblNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtGudang" ValidationGroup="nilai" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:Label ID="lblLokasi" runat="server">Lokasi</asp:Label> <asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ValidationGroup="nilai" ErrorMessage="Lokasi harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:Label ID="lblCatatan" runat="server">Catatan</asp:Label></td><td><asp:DropDownList ID="ddlCatatan" runat="server" />
<asp:Label ID="lblPenggantian" runat="server">Penggantian</asp:Label> <asp:DropDownList ID="ddlPenggantian" runat="server" /></td></tr>
<tr><td>PPn</td><td><asp:CheckBox ID="chkPPn" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:Button ID="btnSalinRetur" runat="server" Text="Salin retur" CausesValidation="false" Visible="false" />
</asp:Panel>
<asp:Panel ID="pnlPosting" runat="server"><asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" /></asp:Panel>
<asp:Panel ID="panelSalinRetur" runat="server">
<asp:DataGrid ID="gridSalinRetur" runat="server" />
<asp:Button ID="btnSaveRetur" runat="server" Text="Simpan" CausesValidation="false" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelReturAddNewRow" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnCounter" runat="server" CausesValidation="false">Baris penerimaan</asp:LinkButton></td><td><asp:TextBox ID="Retur_AddNewRow_txtCounter" runat="server" AutoPostBack="true" Columns="38" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Item</asp:LinkButton></td>
<td><asp:TextBox ID="Retur_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="Retur_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" Columns="40" /> <asp:CheckBox ID="chkNonStock" runat="server" Enabled="false" Text="Non stock" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Retur_AddNewRow_txtKuantitas" runat="server" Columns="10" />
<asp:DropDownList ID="Retur_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Retur_AddNewRow_txtFaktor" runat="server" ReadOnly="true" Columns="8" />
Stok <asp:TextBox ID="AddNewRow_QtyStock" runat="server" ReadOnly="true" Columns="10" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="Retur_AddNewRow_txtharga" runat="server" Columns="15" />
Diskon 1 / 2 (%) <asp:TextBox ID="Retur_AddNewRow_txtDiskonPc" runat="server" Columns="6" /> <asp:TextBox ID="Retur_AddNewRow_txtDiskonPc2" runat="server" Columns="6" /></td></tr>
<tr><td>Expired / Batch</td><td><asp:TextBox ID="Retur_AddNewRow_txtExpired" runat="server" Columns="10" /> <asp:TextBox ID="Retur_AddnewRow_txtNoBatch" runat="server" Columns="15" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvRetur_AddNewRow_txtKodeItem" runat="server" ControlToValidate="Retur_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvDiskonPc" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc" ErrorMessage="Diskon 1 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc" ErrorMessage="Diskon 1 antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc2" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc2" ErrorMessage="Diskon 2 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc2" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc2" ErrorMessage="Diskon 2 antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<br /><asp:Button ID="Retur_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Retur_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridRetur" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qty", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 1 (%)"><ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 2 (%)"><ItemTemplate><asp:Label ID="_lblDiskonPc2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc2", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "expired") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Batch"><ItemTemplate><asp:Label ID="_lblNoBatch" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nobatch") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server">Total</asp:Label></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalDiskonDT" runat="server">Diskon item</asp:Label></td><td><asp:TextBox ID="lblTotalDiskonDT" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonPc" runat="server">Diskon (%)</asp:Label></td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" AutoPostBack="true" Columns="6" />
<asp:Label ID="lblHdDiskonRp" runat="server">Diskon</asp:Label> <asp:TextBox ID="txtHdDiskonRp" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblPPn" runat="server" />%)</td><td><asp:TextBox ID="txtPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblMaterai" runat="server">Materai</asp:Label></td><td><asp:TextBox ID="txtMaterai" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalAkhir" runat="server">Total akhir</asp:Label></td><td><asp:TextBox ID="lblTotalAkhir" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnCetakRetPenerimaanDenganNilai" runat="server" Text="Cetak dengan nilai" CausesValidation="false" Visible="false" />
<asp:Button ID="btnCetakRetPenerimaanTanpaNilai" runat="server" Text="Cetak tanpa nilai" CausesValidation="false" Visible="false" />
<asp:RadioButtonList ID="rdbCetakan" runat="server">
<asp:ListItem Value="ctkRetPenerimaanDenganNilai" Selected="True">Cetak retur dengan nilai</asp:ListItem>
<asp:ListItem Value="ctkRetPenerimaanTanpaNilai">Cetak retur tanpa nilai</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
