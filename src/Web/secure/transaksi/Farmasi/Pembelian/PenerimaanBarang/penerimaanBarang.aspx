<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang.penerimaanBarang" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Penerimaan Barang</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Penerimaan Barang</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>No. Penerimaan</td><td><asp:TextBox ID="txtNoPenerimaan" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lBtnNoPenerimaan" runat="server" CausesValidation="false">...</asp:LinkButton></td>
<td>Tgl. Terima</td><td><asp:TextBox ID="txtTglTerima" runat="server" MaxLength="10" /></td></tr>
<tr><td>No. Faktur Supplier</td><td><asp:TextBox ID="txtNoKirim" runat="server" MaxLength="20" /></td>
<td>Tgl. Faktur</td><td><uc:calendarModule2 ID="calTglFaktur" runat="server" /></td></tr>
<tr><td>Tgl. Jatuh Tempo</td><td><uc:calendarModule2 ID="cal2" runat="server" /></td>
<td>Penerima</td><td><asp:DropDownList ID="ddlPenerima" runat="server" /></td></tr>
<tr><td>Jenis Pembayaran</td><td><asp:DropDownList ID="ddlJenisPembayaran" runat="server" AutoPostBack="true" /></td>
<td>Mata Uang</td><td><asp:DropDownList ID="ddlMataUang" runat="server" AutoPostBack="true" /> Kurs <asp:TextBox ID="txtKurs" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Gudang</td><td><asp:TextBox ID="txtGudang" runat="server" AutoPostBack="true" MaxLength="5" />
<asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblNamaGudang" runat="server" /></td>
<td><asp:Label ID="lblLokasi" runat="server" Text="Lokasi" /></td><td><asp:DropDownList ID="ddlLokasi" runat="server" /></td></tr>
<tr><td>Supplier</td><td colspan="3"><asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Button ID="btnSupplier" runat="server" Text="Supplier" CausesValidation="false" Visible="false" />
<asp:Label ID="lblNamaSupplier" runat="server" /></td></tr>
<tr><td colspan="4"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td>Catatan</td><td><asp:TextBox ID="txtcatatan" runat="server" MaxLength="50" /></td>
<td colspan="2"><asp:CheckBox ID="chkPPn" runat="server" Text="PPn" AutoPostBack="true" />
<asp:CheckBox ID="chkPosting" runat="server" Text="Posting" Enabled="false" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Kode supplier harus diisi" Display="Dynamic" />
<asp:Panel ID="pnlFPajak" runat="server">
No. Faktur Pajak <asp:TextBox ID="txtNoFPajak" runat="server" MaxLength="20" />
Tgl. Faktur Pajak <asp:TextBox ID="txtTglFPajak" runat="server" MaxLength="10" />
<asp:CheckBox ID="chkNotaRetur" runat="server" Text="Nota Retur" />
</asp:Panel>
<asp:Button ID="btnSalinPesanan" runat="server" Text="Salin Pesanan" />
</asp:Panel>
<asp:Panel ID="pnlposting" runat="server">
<b>Penerimaan ini sudah di-approve.</b>
<asp:Button ID="btnUpdate" runat="server" Text="Update Keterangan" CausesValidation="false" />
<asp:Button ID="btnUpdateNoFaktur" runat="server" Text="Update No. Faktur" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelPenerimaanAddNewRow" runat="server">
<table>
<tr><td>No. Pesan</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtNoPesan" runat="server" AutoPostBack="true" MaxLength="10" /></td>
<td>Counter Pesan</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtCounter" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="lBtnCounter" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="Penerimaan_AddNewRow_txtCounterTerima" runat="server" style="display:none" />
<asp:LinkButton ID="lBtnCounterTerima" runat="server" CausesValidation="false" Visible="false">...</asp:LinkButton></td></tr>
<tr><td>Kode Item</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">...</asp:LinkButton></td>
<td>Nama Item</td><td><asp:TextBox ID="Penerimaan_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtKuantitas" runat="server" />
<asp:TextBox ID="Penerimaan_AddNewRow_txtKuantitasPsn" runat="server" /></td>
<td>Satuan</td><td><asp:DropDownList ID="Penerimaan_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Penerimaan_AddNewRow_txtFaktor" runat="server" ReadOnly="true" />
<asp:TextBox ID="Penerimaan_AddNewRow_txtFaktorPsn" runat="server" /></td></tr>
<tr><td>No. Batch</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtNoBatch" runat="server" MaxLength="20" /></td>
<td>Expired</td><td><asp:TextBox ID="Penerimaan_AddNewRow_txtExpired" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
<tr><td colspan="4"><asp:CheckBox ID="Penerimaan_AddNewRow_chkBonus" runat="server" Text="Bonus" AutoPostBack="true" />
<asp:CheckBox ID="Penerimaan_AddNewRow_txtAcc" runat="server" Text="Terima lebih dari pesanan" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvPenerimaan_AddNewRow_txtKodeItem" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPenerimaan_AddNewRow_txtNamaItem" runat="server" ControlToValidate="Penerimaan_AddNewRow_lblNamaItem" ErrorMessage="Nama item harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtKuantitas" ErrorMessage="Qty Terima harus lebih dari 0 !" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:Label ID="lblError" runat="server" />
<asp:Panel ID="pnlNotBonus" runat="server">
Harga <asp:TextBox ID="Penerimaan_AddNewRow_txtharga" runat="server" /> <asp:Label ID="lblCur1" runat="server" />
Kurs <asp:TextBox ID="Penerimaan_AddNewRow_txtKurs" runat="server" />
Diskon 1 <asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonPc" runat="server" />% <asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonRp" runat="server" ReadOnly="true" /> <asp:Label ID="lblCur2" runat="server" />
Diskon 2 <asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonPc2" runat="server" />% <asp:TextBox ID="Penerimaan_AddNewRow_txtDiskonRp2" runat="server" ReadOnly="true" /> <asp:Label ID="lblCur3" runat="server" />
Jumlah <asp:TextBox ID="Penerimaan_AddNewRow_txtJumlah" runat="server" ReadOnly="true" /> <asp:Label ID="lblCur4" runat="server" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc" ErrorMessage="Diskon 1 harus antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc" ErrorMessage="Diskon 1 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvDiskonRp" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonRp" ErrorMessage="Diskon 1 (Rp) harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc2" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc2" ErrorMessage="Diskon 2 harus antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskonPc2" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonPc2" ErrorMessage="Diskon 2 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvDiskonRp2" runat="server" ControlToValidate="Penerimaan_AddNewRow_txtDiskonRp2" ErrorMessage="Diskon 2 (Rp) harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
</asp:Panel>
<asp:Button ID="Penerimaan_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Penerimaan_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridPenerimaan" runat="server" AutoGenerateColumns="false" DataKeyField="counterterima" AllowSorting="true">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="_lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah Bonus</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" AlternateText="Hapus" CausesValidation="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Edit</asp:LinkButton></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Pesan" SortExpression="nopesan">
<ItemTemplate><asp:Label ID="_lblNoPesan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nopesan") %>' />
<asp:Label ID="_lblCounter" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang">
<ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmdesc1">
<ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmdesc1") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas">
<ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtyterima") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan">
<ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor">
<ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga">
<ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga2", "{0:#,##0.00}") %>' />
<asp:Label ID="_lblKurs" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kurs") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 1 (%)">
<ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc") %>' />
<asp:Label ID="_lblDiskonRp" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonrp", "{0:#,##0.00}") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 2 (%)">
<ItemTemplate><asp:Label ID="_lblDiskonPc2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc2") %>' />
<asp:Label ID="_lblDiskonRp2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonrp2", "{0:#,##0.00}") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Jumlah">
<ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Batch">
<ItemTemplate><asp:Label ID="_lblNoBatch" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nobatch") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired">
<ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# If((DataBinder.Eval(Container.DataItem, "expired") & "").Trim().Length = 8, DRAVANIX.Web.CommonFunction.[CDate]((DataBinder.Eval(Container.DataItem, "expired") & "").Trim(), "yyyyMMdd").ToString("dd-MM-yyyy"), "") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Bonus">
<ItemTemplate><asp:CheckBox ID="_chkBonus" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(DataBinder.Eval(Container.DataItem, "bonus")) %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Terima Lebih">
<ItemTemplate><asp:CheckBox ID="_chkAcc" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetDouble(DataBinder.Eval(Container.DataItem, "lebih")) = 1 %>' />
<asp:Label ID="_lblCatatan" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server" Text="Total" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /> <asp:Label ID="lblCur5" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalDiskonDT" runat="server" Text="Total Diskon Item" /></td><td><asp:TextBox ID="txtTotalDiskonDT" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonPc" runat="server" Text="Diskon (%)" /></td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonRp" runat="server" Text="Diskon (Rp)" /></td><td><asp:TextBox ID="txtHdDiskonRp" runat="server" AutoPostBack="true" /> <asp:Label ID="lblCur6" runat="server" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblPPn" runat="server" />%)</td><td><asp:TextBox ID="txtPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblOngkos" runat="server" Text="Ongkos Angkut" /></td><td><asp:TextBox ID="txtOngkos" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label ID="lblMaterai" runat="server" Text="Materai" /></td><td><asp:TextBox ID="txtMaterai" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label ID="lblDP" runat="server" Text="Uang Muka" /></td><td><asp:TextBox ID="txtDP" runat="server" AutoPostBack="true" /> <asp:Label ID="lblCur7" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalAkhir" runat="server" Text="Total Akhir" /></td><td><asp:TextBox ID="lblTotalAkhir" runat="server" ReadOnly="true" /> <asp:Label ID="lblCur8" runat="server" /></td></tr>
</table>
<asp:Panel ID="PanelSalinPesanan" runat="server">
<h4>Salin Pesanan</h4>
<asp:ValidationSummary ID="ValidationSummarySalin" runat="server" />
<asp:DataGrid ID="gridSalinPesanan" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn HeaderText="Pilih">
<ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Pesan" SortExpression="nopesan">
<ItemTemplate><asp:Label ID="_lblNoPesan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nopesan") %>' />
<asp:Label ID="_lblCounter" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' Visible="false" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang">
<ItemTemplate><asp:Label ID="_lblKdBarang" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="nmdesc1" HeaderText="Nama Item" SortExpression="nmdesc1" />
<asp:TemplateColumn HeaderText="Qty Terima">
<ItemTemplate><asp:TextBox ID="txtQtySisa" runat="server" Columns="6" Text='<%# DataBinder.Eval(Container.DataItem, "qtysisa") %>' />
<asp:TextBox ID="txtQtySisaCek" runat="server" style="display:none" Text='<%# DataBinder.Eval(Container.DataItem, "qtysisa") %>' />
<asp:CompareValidator ID="cvQtyGrid" runat="server" ControlToValidate="txtQtySisa" ErrorMessage="Qty terima harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvQtyGrid2" runat="server" ControlToValidate="txtQtySisa" ControlToCompare="txtQtySisaCek" ErrorMessage="Kuantitas melebihi sisa pesanan" Display="Dynamic" Operator="LessThanEqual" Type="Double" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan">
<ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' />
(<asp:Label ID="_lblSatuanKc" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuankc") %>' /> x
<asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor") %>' />)</ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga">
<ItemTemplate><asp:TextBox ID="_txtHarga" runat="server" Columns="10" Text='<%# DataBinder.Eval(Container.DataItem, "harga") %>' />
<asp:Label ID="_lblMataUang" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "matauang") %>' />
<asp:Label ID="_lblKurs" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kurs") %>' Visible="false" />
<asp:CompareValidator ID="cvHargaGrid" runat="server" ControlToValidate="_txtHarga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Incl. PPn">
<ItemTemplate><asp:CheckBox ID="_chkInclPPn" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 1 (%)">
<ItemTemplate><asp:TextBox ID="_txtDiskonPc" runat="server" Columns="5" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc") %>' />
<asp:CompareValidator ID="cvDiskonPcGrid" runat="server" ControlToValidate="_txtDiskonPc" ErrorMessage="Diskon 1 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPcGrid" runat="server" ControlToValidate="_txtDiskonPc" ErrorMessage="Diskon 1 harus antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 2 (%)">
<ItemTemplate><asp:TextBox ID="_txtDiskonPc2" runat="server" Columns="5" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc2") %>' />
<asp:CompareValidator ID="cvDiskonPcGrid2" runat="server" ControlToValidate="_txtDiskonPc2" ErrorMessage="Diskon 2 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPcGrid2" runat="server" ControlToValidate="_txtDiskonPc2" ErrorMessage="Diskon 2 harus antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Bonus">
<ItemTemplate><asp:CheckBox ID="_chkBonus" runat="server" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(DataBinder.Eval(Container.DataItem, "bonus")) %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Batch">
<ItemTemplate><asp:TextBox ID="_txtNoBatch" runat="server" Columns="10" MaxLength="20" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired (dd-MM-yyyy)">
<ItemTemplate><asp:TextBox ID="_txtExpired" runat="server" Columns="10" MaxLength="10" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSavePesanan" runat="server" Text="Simpan" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<div>
<asp:RadioButtonList ID="rdbCetakan" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="ctkPenerimaan" Selected="True">Penerimaan Barang</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" Text="1" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</div>
<div style="display:none">
<uc:calendarModule2 ID="calExpired" runat="server" />
<uc:calendarModule2 ID="calExpired1" runat="server" />
<asp:TextBox ID="_txtExpired" runat="server" />
</div>
</form>
</body>
</html>
