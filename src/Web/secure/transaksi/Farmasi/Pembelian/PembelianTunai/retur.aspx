<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai.retur" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Retur Pembelian Tunai</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<h3>Retur Pembelian Tunai</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Label ID="lblError" runat="server" ForeColor="Red" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnNoRetur" runat="server" CausesValidation="false">No. Retur</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoRetur" runat="server" AutoPostBack="true" MaxLength="10" /> Tanggal <asp:TextBox ID="txtTanggal" runat="server" Columns="10" MaxLength="10" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnNoBPB" runat="server" CausesValidation="false">No. Pembelian</asp:LinkButton></td>
<td><asp:TextBox ID="txtNoBPB" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:RequiredFieldValidator ID="rfvNoBPB" runat="server" ControlToValidate="txtNoBPB" ErrorMessage="No. pembelian harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:LinkButton ID="lbtnKodeSupplier" runat="server" CausesValidation="false">Supplier</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeSupplier" runat="server" MaxLength="10" /> <asp:Label ID="lblNamaSupplier" runat="server" />
<asp:RequiredFieldValidator ID="rfvKodeSupplier" runat="server" ControlToValidate="txtKodeSupplier" ErrorMessage="Supplier harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td colspan="2"><asp:Label ID="lblInformasiSupplier" runat="server" />:
<asp:Label ID="lblAlamat" runat="server" /> <asp:Label ID="lblKota" runat="server" /> <asp:Label ID="lblKodePos" runat="server" />
Telp. <asp:Label ID="lblTelepon" runat="server" /> Fax <asp:Label ID="lblFax" runat="server" /> Kontak <asp:Label ID="lblContact" runat="server" /></td></tr>
<tr><td><asp:LinkButton ID="lbtnGudang" runat="server" CausesValidation="false">Gudang</asp:LinkButton></td>
<td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" Columns="6" /> <asp:TextBox ID="txtNamaGudang" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="rfvGudang" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:Label ID="lblLokasi" runat="server">Lokasi</asp:Label> <asp:DropDownList ID="ddlLokasi" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvLokasi" runat="server" ControlToValidate="ddlLokasi" ErrorMessage="Lokasi harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td><asp:Label ID="lblCatatan" runat="server">Catatan</asp:Label></td><td><asp:DropDownList ID="ddlCatatan" runat="server" /></td></tr>
<tr><td>PPn</td><td><asp:CheckBox ID="chkPPn" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:Button ID="btnSalinRetur" runat="server" Text="Salin dari pembelian" />
</asp:Panel>
<asp:Panel ID="pnlPosting" runat="server"><asp:CheckBox ID="chkPosting" runat="server" Enabled="false" Text="Posting" /></asp:Panel>
<asp:Panel ID="panelSalinRetur" runat="server">
<asp:DataGrid ID="gridSalinPembelian" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="Retur"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /><asp:Label ID="_lblCounter" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "counter") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Pembelian"><ItemTemplate><asp:Label ID="_lblTerima" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nobukti") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="kdbarang" HeaderText="Kode Item" />
<asp:BoundColumn DataField="nmbarang" HeaderText="Nama Item" />
<asp:BoundColumn DataField="satuan" HeaderText="Satuan" />
<asp:BoundColumn DataField="harga" HeaderText="Harga" DataFormatString="{0:#,##0.00}" />
<asp:TemplateColumn HeaderText="Qty Sisa"><ItemTemplate><asp:TextBox ID="txtQtySisa" runat="server" ReadOnly="true" Columns="8" Text='<%# DataBinder.Eval(Container.DataItem, "qtysisa") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty Retur"><ItemTemplate><asp:TextBox ID="txtQtyRetur" runat="server" Columns="8" Text="0" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSaveRetur" runat="server" Text="Simpan retur" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<asp:Panel ID="panelReturAddNewRow" runat="server">
<table>
<tr><td><asp:LinkButton ID="lBtnCounter" runat="server" CausesValidation="false">Counter</asp:LinkButton></td><td><asp:TextBox ID="Retur_AddNewRow_txtCounter" runat="server" ReadOnly="true" />
<asp:CheckBox ID="Retur_AddNewRow_chkNonMaster" runat="server" Text="Non master" /></td></tr>
<tr><td>Kode Item</td><td><asp:TextBox ID="Retur_AddNewRow_txtKodeItem" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:TextBox ID="Retur_AddNewRow_txtNamaItem" runat="server" Columns="40" /> <asp:CheckBox ID="chkNonStock" runat="server" Text="Non stock" /></td></tr>
<tr><td>Kuantitas</td><td><asp:TextBox ID="Retur_AddNewRow_txtKuantitas" runat="server" Columns="10" />
<asp:DropDownList ID="Retur_AddNewRow_ddlSatuan" runat="server" AutoPostBack="true" />
Faktor <asp:TextBox ID="Retur_AddNewRow_txtFaktor" runat="server" ReadOnly="true" Columns="8" />
Stok <asp:TextBox ID="AddNewRow_QtyStock" runat="server" ReadOnly="true" Columns="10" /></td></tr>
<tr><td>Harga</td><td><asp:TextBox ID="Retur_AddNewRow_txtharga" runat="server" Columns="15" /> Diskon (%) <asp:TextBox ID="Retur_AddNewRow_txtDiskonPc" runat="server" Columns="6" /></td></tr>
<tr><td>Expired / Batch</td><td><asp:TextBox ID="Retur_AddNewRow_txtExpired" runat="server" Columns="10" /> <asp:TextBox ID="Retur_AddnewRow_txtNoBatch" runat="server" Columns="15" /></td></tr>
</table>
<asp:CompareValidator ID="cvDiskonPc" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc" ErrorMessage="Diskon harus berupa angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonPc" runat="server" ControlToValidate="Retur_AddNewRow_txtDiskonPc" ErrorMessage="Diskon antara 0 dan 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<br /><asp:Button ID="Retur_btnAddNewRow" runat="server" Text="Simpan Item" />
<asp:Button ID="Retur_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
<asp:DataGrid ID="gridRetur" runat="server" AutoGenerateColumns="false" DataKeyField="counter" AllowSorting="true">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item" SortExpression="kdbarang"><ItemTemplate><asp:Label ID="_lblKodeItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "kdbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Item" SortExpression="nmbarang"><ItemTemplate><asp:Label ID="_lblNamaItem" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nmbarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kuantitas" SortExpression="qty"><ItemTemplate><asp:Label ID="_lblKuantitas" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "qty", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuan" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "satuan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Faktor"><ItemTemplate><asp:Label ID="_lblFaktor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "faktor", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga" SortExpression="harga"><ItemTemplate><asp:Label ID="_lblHarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "harga", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)"><ItemTemplate><asp:Label ID="_lblDiskonPc" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "diskon", "{0:#,##0.00}") %>' /><asp:Label ID="_lblDiskonPc2" runat="server" Visible="false" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Expired"><ItemTemplate><asp:Label ID="_lblExpired" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "expired", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Batch"><ItemTemplate><asp:Label ID="_lblNoBatch" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "nobatch") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Sub Total" SortExpression="subtotal"><ItemTemplate><asp:Label ID="_lblSubTotal" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "subtotal", "{0:#,##0.00}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td><asp:Label ID="lblJudulTotal" runat="server">Total</asp:Label> <asp:Label ID="lblCur1" runat="server" /></td><td><asp:TextBox ID="lblTotal" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalDiskonDT" runat="server">Diskon item</asp:Label> <asp:Label ID="lblCur2" runat="server" /></td><td><asp:TextBox ID="lblTotalDiskonDT" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblHdDiskonPc" runat="server">Diskon (%)</asp:Label></td><td><asp:TextBox ID="txtHdDiskonPc" runat="server" AutoPostBack="true" Columns="6" />
<asp:Label ID="lblHdDiskonRp" runat="server">Diskon</asp:Label> <asp:Label ID="lblCur3" runat="server" /> <asp:TextBox ID="txtHdDiskonRp" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>PPn (<asp:Label ID="lblPPn" runat="server" />%) <asp:Label ID="lblCur4" runat="server" /></td><td><asp:TextBox ID="txtPPn" runat="server" ReadOnly="true" /></td></tr>
<tr><td><asp:Label ID="lblMaterai" runat="server">Materai</asp:Label> <asp:Label ID="lblCur5" runat="server" /></td><td><asp:TextBox ID="txtMaterai" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblJudulTotalAkhir" runat="server">Total akhir</asp:Label> <asp:Label ID="lblCur6" runat="server" /></td><td><asp:TextBox ID="lblTotalAkhir" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:Button ID="btnCetakReturPTDenganHarga" runat="server" Text="Cetak dengan harga" CausesValidation="false" Visible="false" />
<asp:Button ID="btnCetakReturPTTanpaHarga" runat="server" Text="Cetak tanpa harga" CausesValidation="false" Visible="false" />
<asp:RadioButtonList ID="rdbCetakan" runat="server">
<asp:ListItem Value="ctkReturPTDenganHarga" Selected="True">Cetak retur dengan harga</asp:ListItem>
<asp:ListItem Value="ctkReturPTTanpaHarga">Cetak retur tanpa harga</asp:ListItem>
</asp:RadioButtonList>
Jumlah label <asp:TextBox ID="txtJmlLabel" runat="server" Columns="3" />
<asp:ImageButton ID="btnRightPanelPrint" runat="server" AlternateText="Cetak" CausesValidation="false" />
</form>
</body>
</html>
