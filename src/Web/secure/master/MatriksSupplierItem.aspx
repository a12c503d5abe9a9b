<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.MatriksSupplierItem" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Matriks Supplier Item</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Matriks Supplier Item</h3>
<asp:Panel ID="pnlHeader" runat="server">
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
</asp:Panel>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelSupplier" runat="server">
<table>
<tr><td>Kode Supplier</td><td><asp:TextBox ID="txtSupplier" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnSupplier" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="Desc_txtSupplier" runat="server" /></td></tr>
<tr><td>Alamat</td><td><asp:TextBox ID="txtAlamat" runat="server" ReadOnly="true" /></td></tr>
<tr><td>Telepon</td><td><asp:TextBox ID="txtTelepon" runat="server" ReadOnly="true" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvSupplier" runat="server" ControlToValidate="txtSupplier" ErrorMessage="Kode supplier harus diisi" Display="Dynamic" />
</asp:Panel>
<asp:Panel ID="pnlMatriksSupplier" runat="server">
<asp:DataGrid ID="gridMatriksSupplier" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="_AddNewRow" CausesValidation="false">Tambah</asp:LinkButton> Kode Item</HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblKodeBarang" runat="server" Text='<%# Eval("KdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Nama Item" DataField="nmbarang" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuanAlt" runat="server" Text='<%# Eval("SatuanAlt") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Harga" DataField="Harga" DataFormatString="{0:#,##0.00}" />
<asp:BoundColumn HeaderText="Diskon (%)" DataField="Diskon" />
<asp:TemplateColumn HeaderText="PPN"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("fPPN")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</asp:Panel>
Pilih item menurut huruf awal namanya:
<asp:DataList ID="listSearch" runat="server" RepeatDirection="Horizontal" OnItemCommand="HandleItemSearchCommand">
<ItemTemplate><asp:LinkButton ID="lbtnSearch" runat="server" CommandName='<%# Eval("huruf") %>' Text='<%# Eval("huruf") %>' CausesValidation="false" /></ItemTemplate>
</asp:DataList>
<asp:Panel ID="pnlCheckList" runat="server">
Item berhuruf awal <asp:Label ID="lblSelectedSearchList" runat="server" />
<asp:DataGrid ID="gridCheckList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
<PagerStyle Mode="NumericPages" />
<Columns>
<asp:TemplateColumn HeaderText="Pilih"><ItemTemplate><asp:CheckBox ID="_chkPesan" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Kode Item"><ItemTemplate><asp:Label ID="_lblKodeBarang2" runat="server" Text='<%# Eval("kdBarang") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Nama Item" DataField="nmdesc1" />
<asp:TemplateColumn HeaderText="Satuan"><ItemTemplate><asp:Label ID="_lblSatuanAlt" runat="server" Text='<%# Eval("satuanbs") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Harga"><ItemTemplate><asp:TextBox ID="_txtHarga" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Diskon (%)"><ItemTemplate><asp:TextBox ID="_txtDiskon" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="PPN"><ItemTemplate><asp:CheckBox ID="_chkPPN" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnSave" runat="server" Text="Simpan Pilihan" />
<asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</asp:Panel>
<%-- Declared by the designer for adding one item at a time; no code of the page shows this panel or handles these controls. --%>
<asp:Panel ID="panelHeader" runat="server" Visible="false">
<asp:LinkButton ID="lbtnKodeBarang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:TextBox ID="txtKdBarang" runat="server" /><asp:Label ID="lblNmItem" runat="server" />
<asp:RequiredFieldValidator ID="rfvKdBarang" runat="server" ControlToValidate="txtKdBarang" ErrorMessage="Kode item harus diisi" Display="Dynamic" />
<asp:TextBox ID="txtDiskon" runat="server" />
<asp:RequiredFieldValidator ID="rfvDiskon" runat="server" ControlToValidate="txtDiskon" ErrorMessage="Diskon harus diisi" Display="Dynamic" />
<asp:CompareValidator ID="cvDiskon" runat="server" ControlToValidate="txtDiskon" ErrorMessage="Diskon harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskon" runat="server" ControlToValidate="txtDiskon" ErrorMessage="Diskon 0 sampai 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:CompareValidator ID="cvDiskonList" runat="server" ControlToValidate="txtDiskon" ErrorMessage="Diskon harus angka" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:RangeValidator ID="rvDiskonList" runat="server" ControlToValidate="txtDiskon" ErrorMessage="Diskon 0 sampai 100" Display="Dynamic" MinimumValue="0" MaximumValue="100" Type="Double" />
<asp:Button ID="btnAddNewRow" runat="server" Text="Simpan" />
<asp:Button ID="btnDone" runat="server" Text="Selesai" CausesValidation="false" />
<asp:Button ID="btnAddAll" runat="server" Text="Tambah Semua" CausesValidation="false" />
<asp:Button ID="btnInsert" runat="server" Text="Sisipkan" CausesValidation="false" />
<asp:Button ID="btnRemove" runat="server" Text="Keluarkan" CausesValidation="false" />
<asp:Button ID="btnAdd" runat="server" Text="Tambah" CausesValidation="false" />
<asp:Button ID="btnHapus" runat="server" Text="Hapus" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
