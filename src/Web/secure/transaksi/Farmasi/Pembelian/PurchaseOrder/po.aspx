<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PurchaseOrder.po" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Pemesanan (PO)</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Pemesanan (PO)</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoBukti" runat="server" CausesValidation="false">No. PO</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoBukti" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:Label ID="lblStatusPO" runat="server">Status</asp:Label> <asp:DropDownList ID="ddlStatusPO" runat="server" /></td></tr>
<tr><td>Tanggal</td><td><uc:calendarModule2 ID="cal" runat="server" /><asp:TextBox ID="txtTanggal" runat="server" Visible="false" />
<asp:RequiredFieldValidator ID="rfvTanggal" runat="server" ControlToValidate="cal$txtDate" ErrorMessage="Tanggal harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
Kirim <uc:calendarModule2 ID="calKirim" runat="server" />
<asp:Panel ID="pnlTglExpired" runat="server" style="display:inline">Expired <uc:calendarModule2 ID="calExpired" runat="server" /></asp:Panel></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:Label ID="lblNamaSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Supplier harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:Button ID="btnSupplier" runat="server" Text="..." CausesValidation="false" Visible="false" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" />
Minimum pemesanan <asp:Label ID="lblNilaiMinimumPemesanan" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblKodePemesan" runat="server">Pemesan</asp:Label></td><td><asp:DropDownList ID="ddlKodePemesan" runat="server" />
<asp:Label ID="lblKodeTOF" runat="server">Pembayaran</asp:Label> <asp:DropDownList ID="ddlKodeTOF" runat="server" />
<asp:Label ID="lblKodeFOB" runat="server">Franco</asp:Label> <asp:DropDownList ID="ddlKodeFOB" runat="server" /></td></tr>
<tr><td>Mata uang</td><td><asp:DropDownList ID="ddlMataUang" runat="server" AutoPostBack="true" /> Kurs <asp:TextBox ID="txtKurs" runat="server" Columns="8" /></td></tr>
<tr><td>Syarat bayar</td><td><asp:TextBox ID="txtSyaratBayar" runat="server" Columns="40" /></td></tr>
<tr><td>Catatan</td><td><asp:TextBox ID="txtcatatan" runat="server" Columns="50" /></td></tr>
<tr><td>PPn</td><td><asp:CheckBox ID="chkPPn" runat="server" AutoPostBack="true" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlposting" runat="server">
<asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" />
<asp:Button ID="btnUnposting" runat="server" Text="Unposting" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelPemesananAddNewRow" runat="server">
<table>
<tr><td>Counter</td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtCounter" runat="server" ReadOnly="true" /> No. PR <asp:TextBox ID="Pemesanan_AddNewRow_txtNoMinta" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:LinkButton ID="lBtnKodeItem" runat="server" CausesValidation="false">Kode Item</asp:LinkButton></td>
<td><asp:TextBox ID="Pemesanan_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="Pemesanan_AddNewRow_lblNamaItem" runat="server" ReadOnly="true" Columns="40" />
<asp:ImageButton ID="lbtnDaftarHargaBeliItem" runat="server" AlternateText="Harga beli" CausesValidation="false" />
<asp:Button ID="btnKonversiSatuan" runat="server" Text="Konversi satuan" CausesValidation="false" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtKuantitas" runat="server" Columns="10" />
<asp:DropDownList ID="Pemesanan_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Pemesanan_AddNewRow_txtFaktor" runat="server" ReadOnly="true" Columns="8" />
On order <asp:TextBox ID="Pemesanan_AddNewRow_txtOPO" runat="server" ReadOnly="true" Columns="10" /></td></tr>
<tr><td>Harga <asp:Label ID="lblCur" runat="server" /></td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtharga" runat="server" Columns="15" />
<asp:CheckBox ID="Pemesanan_AddNewRow_chkPPN" runat="server" Text="PPn" />
<asp:CheckBox ID="Pemesanan_AddNewRow_chkBonus" runat="server" Text="Bonus" AutoPostBack="true" /></td></tr>
<tr><td>Diskon 1 / 2 (%)</td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtDiskon" runat="server" Columns="6" /> <asp:TextBox ID="Pemesanan_AddNewRow_txtDiskon2" runat="server" Columns="6" /></td></tr>
<tr><td>Catatan</td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtCatatan" runat="server" Columns="40" /></td></tr>
<tr><td>Spesifikasi</td><td><asp:TextBox ID="Pemesanan_AddNewRow_txtSpesifikasi" runat="server" Columns="40" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtKodeItem" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtKodeItem" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtNamaItem" runat="server" ControlToValidate="Pemesanan_AddNewRow_lblNamaItem" ErrorMessage="Kode item tidak dikenal" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtKuantitas" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvKuantitas" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:CompareValidator ID="cvKuantitas1" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtKuantitas" ErrorMessage="Kuantitas harus lebih besar dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Double" />
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtHarga" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtharga" ErrorMessage="Harga harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvHarga" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtharga" ErrorMessage="Harga harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Currency" />
<asp:CompareValidator ID="cvHarga1" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtharga" ErrorMessage="Harga harus lebih besar dari 0" Display="Dynamic" Operator="GreaterThan" ValueToCompare="0" Type="Currency" />
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtDiskon" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon" ErrorMessage="Diskon 1 harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon" ErrorMessage="Diskon 1 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon" ErrorMessage="Diskon 1 antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:RequiredFieldValidator ID="rfvPemesanan_AddNewRow_txtDiskon2" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon2" ErrorMessage="Diskon 2 harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvDiskon2" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon2" ErrorMessage="Diskon 2 harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon2" runat="server" ControlToValidate="Pemesanan_AddNewRow_txtDiskon2" ErrorMessage="Diskon 2 antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<br /><asp:Button ID="Pemesanan_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Pemesanan_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridPemesanan" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qtypesan"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qtypesan", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga2"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga2", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="PPn"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" Enabled="false" Checked='<%# Convert.ToBoolean(DataBinder.Eval(Container.DataItem, "ppn")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 1 (%)"><ItemTemplate><asp:Label ID="_lblDiskon" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon 2 (%)"><ItemTemplate><asp:Label ID="_lblDiskon2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskonpc2", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Bonus"><ItemTemplate><asp:CheckBox ID="_chkBonus" runat="server" Enabled="false" Checked='<%# Convert.ToBoolean(DataBinder.Eval(Container.DataItem, "bonus")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Catatan"><ItemTemplate><asp:Label ID="_lblCatatan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "catatan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Spesifikasi"><ItemTemplate><asp:Label ID="_lblSpesifikasi" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "spesifikasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. PR"><ItemTemplate><asp:Label ID="_lblnominta" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nominta") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td>Total <asp:Label ID="lblCur2" runat="server" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Diskon item <asp:Label ID="lblCur3" runat="server" /></td><td><asp:TextBox ID="lblDiskon" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonPc" runat="server">Diskon (%)</asp:Label></td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" AutoPostBack="true" Columns="6" />
<asp:Label ID="lblHdDiskonRp" runat="server">Diskon (Rp)</asp:Label> <asp:TextBox ID="txtHdDiskonRp" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Uang muka <asp:Label ID="lblCur4" runat="server" /></td><td><asp:TextBox ID="lblUangMuka" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblKetPPn" runat="server" />%) <asp:Label ID="lblCur5" runat="server" /></td><td><asp:TextBox ID="lblPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Total setelah PPn <asp:Label ID="lblCur6" runat="server" /></td><td><asp:TextBox ID="lblTotalAftPPn" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnPermintaanPenawaranHarga" runat="server" Text="Permintaan penawaran harga" CausesValidation="false" />
<asp:Button ID="btnCetakPermintaanPenawaranHarga" runat="server" Text="Cetak penawaran harga" CausesValidation="false" Visible="false" />
<asp:RadioButtonList ID="rdbCetakan" runat="server">
<asp:ListItem Value="ctkCetakanPOHarga" Selected="True">Cetak PO dengan harga</asp:ListItem>
<asp:ListItem Value="ctkCetakanPOTHarga">Cetak PO tanpa harga</asp:ListItem>
<asp:ListItem Value="ctkCetakanPOFBesar">Cetak PO format besar</asp:ListItem>
<asp:ListItem Value="ctkCetakPPH">Cetak permintaan penawaran harga</asp:ListItem>
<asp:ListItem Value="ctkReorderPO">Cetak reorder PO</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
