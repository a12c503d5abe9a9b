<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.secure.master.GudangLokasi.gudang" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Gudang dan Lokasi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Gudang dan Lokasi</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="panelHeader" runat="server">
<table>
<tr><td>Kode Gudang</td><td><asp:TextBox ID="txtKodeGudang" runat="server" AutoPostBack="true" MaxLength="5" />
<asp:LinkButton ID="lbtnKodeGudang" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:RequiredFieldValidator ID="rfvKode" runat="server" ControlToValidate="txtKodeGudang" ErrorMessage="Kode gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Nama Gudang</td><td><asp:TextBox ID="txtNamaGudang" runat="server" MaxLength="50" />
<asp:RequiredFieldValidator ID="rfvNama" runat="server" ControlToValidate="txtNamaGudang" ErrorMessage="Nama gudang harus diisi" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Alamat</td><td><asp:TextBox ID="txtAlamat" runat="server" MaxLength="100" /><asp:TextBox ID="Textbox2" runat="server" Visible="false" /></td></tr>
<tr><td>Telepon</td><td><asp:TextBox ID="txtTelepon" runat="server" MaxLength="20" /></td></tr>
<tr><td>Kode Account</td><td><asp:TextBox ID="txtKodeAccount" runat="server" MaxLength="10" /></td></tr>
<tr><td>Amm Gudang</td><td><asp:TextBox ID="txtAmmGudang" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkDiscontinue" runat="server" Text="Discontinue" /></td></tr>
</table>
</asp:Panel>
<asp:DataGrid ID="gridLokasi" runat="server" AutoGenerateColumns="false" AllowSorting="true" ShowFooter="false">
<Columns>
<asp:TemplateColumn HeaderText="Kode" SortExpression="kdLokasi">
<HeaderTemplate><asp:LinkButton ID="lbtnAddNewRow" runat="server" CommandName="__AddNewRow" CausesValidation="false">Tambah Lokasi</asp:LinkButton></HeaderTemplate>
<ItemTemplate><asp:Label ID="_lblKodeLokasi" runat="server" Text='<%# Eval("kdLokasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Nama Lokasi" SortExpression="nmLokasi"><ItemTemplate><asp:Label ID="_lblNamaLokasi" runat="server" Text='<%# Eval("nmLokasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Lead Time"><ItemTemplate><asp:Label ID="_lblleadtime" runat="server" Text='<%# Eval("leadtime") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Lead Time Max"><ItemTemplate><asp:Label ID="_lblleadtimemax" runat="server" Text='<%# Eval("leadtimemax") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tgl. Mulai"><ItemTemplate><asp:Label ID="_lblTglMulai" runat="server" Text='<%# Eval("tglMulai", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Status"><ItemTemplate><asp:Label ID="_lblKodeStatus" runat="server" Text='<%# Eval("kdStatus") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Konsinyasi"><ItemTemplate><asp:CheckBox ID="_chkKonsinyasi" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("konsinyasi")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Temporari"><ItemTemplate><asp:CheckBox ID="_chkTemporary" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("temporari")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Discontinue"><ItemTemplate><asp:CheckBox ID="_chkDiscontinue" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("discontinue")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Ubah</asp:LinkButton>
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Panel ID="panelLokasiAddNewRow" runat="server">
<table>
<tr><td>Kode Lokasi</td><td><asp:TextBox ID="Lokasi_AddNewRow_txtKodeLokasi" runat="server" MaxLength="5" /></td></tr>
<tr><td>Nama Lokasi</td><td><asp:TextBox ID="Lokasi_AddNewRow_txtNamaLokasi" runat="server" MaxLength="25" /></td></tr>
<tr><td>Lead Time</td><td><asp:TextBox ID="Lokasi_AddNewRow_txtLeadtime" runat="server" /> Max <asp:TextBox ID="Lokasi_AddNewRow_txtLeadtimeMax" runat="server" /></td></tr>
<tr><td>Tgl. Mulai</td><td><asp:TextBox ID="Lokasi_AddNewRow_txtTglMulai" runat="server" MaxLength="10" /> (dd-MM-yyyy)</td></tr>
<tr><td>Status</td><td><asp:DropDownList ID="Lokasi_AddNewRow_ddlStatusLokasi" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="Lokasi_AddNewRow_chkKonsinyasi" runat="server" Text="Konsinyasi" />
<asp:CheckBox ID="Lokasi_AddNewRow_chkTemporari" runat="server" Text="Temporari" />
<asp:CheckBox ID="Lokasi_AddNewRow_chkDiscontinue" runat="server" Text="Discontinue" /></td></tr>
</table>
<asp:RequiredFieldValidator ID="rfvLokasi_AddNewRow_txtKodeLokasi" runat="server" ControlToValidate="Lokasi_AddNewRow_txtKodeLokasi" ErrorMessage="Kode lokasi harus diisi" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvLokasi_AddNewRow_txtNamaLokasi" runat="server" ControlToValidate="Lokasi_AddNewRow_txtNamaLokasi" ErrorMessage="Nama lokasi harus diisi" Display="Dynamic" />
<asp:Button ID="Lokasi_btnAddNewRow" runat="server" Text="Simpan Lokasi" />
<asp:Button ID="Lokasi_btnDone" runat="server" Text="Selesai" CausesValidation="false" />
</asp:Panel>
</form>
</body>
</html>
