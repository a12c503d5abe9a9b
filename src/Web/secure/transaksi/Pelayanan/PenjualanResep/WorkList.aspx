<%@ Page Language="vb" AutoEventWireup="false" EnableEventValidation="false" Inherits="DRAVANIX.Web.Secure.Transaksi.Pelayanan.PenjualanResep.WorkList" %>
<%@ Register TagPrefix="ew" Namespace="eWorld.UI" Assembly="eWorld.UI" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Work List Resep</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Work List Resep</h3>
<asp:ValidationSummary ID="ValidationSummary" runat="server" />
<asp:Panel ID="pnl_1" runat="server">
<asp:RadioButtonList ID="rdbDaftarPasien" runat="server" RepeatDirection="Horizontal" AutoPostBack="true">
<asp:ListItem Value="Registrasi">Daftar Registrasi</asp:ListItem>
<asp:ListItem Value="Order">Daftar Order</asp:ListItem>
</asp:RadioButtonList>
<asp:Panel ID="pnl_Registrasi" runat="server">
Asal Pasien <asp:DropDownList ID="ddlAsalPasienRegistrasi" runat="server" AutoPostBack="true" />
<asp:Panel ID="pnl_Registrasi_Tanggal" runat="server">Tanggal <uc:calendarModule2 ID="calTglRegistrasi" runat="server" /></asp:Panel>
<asp:Panel ID="pnl_ServiceUnit" runat="server">Unit <asp:DropDownList ID="ddlServiceUnit" runat="server" AutoPostBack="true" /></asp:Panel>
<asp:LinkButton ID="lbtnRefreshRegistrasi" runat="server" Text="Refresh" CausesValidation="false" />
<asp:LinkButton ID="lbtnListTransaksi" runat="server" Text="Daftar Transaksi" CausesValidation="false" />
<asp:DataGrid ID="gridRegistrasi" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" />
<asp:BoundColumn DataField="norm" HeaderText="No. RM" />
<asp:BoundColumn DataField="nama" HeaderText="Nama" />
</Columns>
</asp:DataGrid>
Jumlah Pasien <asp:Label ID="txtTotalPasienRegistrasi" runat="server" />
</asp:Panel>
<asp:Panel ID="pnl_Order" runat="server">
Tanggal <uc:calendarModule2 ID="calTanggal" runat="server" />
Penunjang <asp:DropDownList ID="ddlPnjMedis" runat="server" />
Asal Pasien <asp:DropDownList ID="ddlAsalPasien" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="lbtnRefresh" runat="server" Text="Refresh" CausesValidation="false" />
<asp:Button ID="btnAppointmentPasienLangsung" runat="server" Text="Appointment Pasien Langsung" CausesValidation="false" />
<asp:Button ID="btnresepbebas" runat="server" Text="Resep Bebas" CausesValidation="false" />
<asp:DataGrid ID="gridInformasiPasien" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:TemplateColumn><HeaderTemplate><asp:LinkButton ID="__lbtnAddNewRowAppointment" runat="server" CommandName="__AddNewRowAppointment" Text="Appointment" CausesValidation="false" /></HeaderTemplate>
<ItemTemplate><asp:LinkButton ID="_lbtnEdit" runat="server" CommandName="gridInformasiPasien_Edit" Text="Ubah" CausesValidation="false" />
<asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="__deleteWorklist" AlternateText="Hapus" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="No. Order" SortExpression="nojo"><ItemTemplate><asp:Label ID="_lbtnNoOrder" runat="server" Text='<%# Eval("nojo") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="noreg" HeaderText="No. Registrasi" SortExpression="noreg" />
<asp:BoundColumn DataField="norm" HeaderText="No. RM" SortExpression="norm" />
<asp:BoundColumn DataField="nmpasien" HeaderText="Pasien" SortExpression="nmpasien" />
<asp:BoundColumn DataField="App" HeaderText="Asal" SortExpression="App" />
<asp:TemplateColumn HeaderText="Unit"><ItemTemplate><asp:Label ID="_lblUnit" runat="server" Text='<%# Eval("kdUnit") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="CatatanKlinis" HeaderText="Catatan Klinis" />
<asp:TemplateColumn HeaderText="Order / Realisasi"><ItemTemplate><asp:Label ID="_lblOpenOrder" runat="server" Text='<%# Eval("OpenOrder") %>' /> / <asp:Label ID="_lblJmlRealisasi" runat="server" Text='<%# Eval("JmlRealisasi") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Dilayani"><ItemTemplate><asp:CheckBox ID="grdRegHeader_chkDilayani" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("IsServiced")) %>' />
<asp:LinkButton ID="_lbtnUpdateIsService" runat="server" CommandName="_UpdateIsService" Text="Ubah" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Validasi"><ItemTemplate><asp:CheckBox ID="_chkValidasi" runat="server" />
<asp:LinkButton ID="_lbtnSave" runat="server" CommandName="Save" Text="Simpan" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
Jumlah Pasien <asp:TextBox ID="txtTotalPasien" runat="server" ReadOnly="true" Columns="4" />
Sudah Dilayani <asp:TextBox ID="txtTotalSudahDilayani" runat="server" ReadOnly="true" Columns="4" />
Belum Dilayani <asp:TextBox ID="txtTotalBelumDilayani" runat="server" ReadOnly="true" Columns="4" />
</asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlEditWorkList" runat="server">
<fieldset><legend>Order</legend>
No. Order <asp:TextBox ID="Edit_txtNoJO" runat="server" ReadOnly="true" />
No. Registrasi <asp:TextBox ID="Edit_txtNoReg" runat="server" ReadOnly="true" />
Tgl. Order <asp:TextBox ID="Edit_txtTglOrder" runat="server" ReadOnly="true" /><br />
Asal Pasien <asp:DropDownList ID="Edit_ddlAsalPasien" runat="server" />
Unit <asp:TextBox ID="Edit_txtKdUnit" runat="server" ReadOnly="true" /> <asp:TextBox ID="Edit_txtNmUnit" runat="server" ReadOnly="true" />
Penunjang <asp:TextBox ID="Edit_txtKdPMedis" runat="server" ReadOnly="true" /> <asp:TextBox ID="Edit_txtNmPMedis" runat="server" ReadOnly="true" /><br />
No. RM <asp:TextBox ID="Edit_txtNoRM" runat="server" />
Nama <asp:TextBox ID="Edit_txtNmPasien" runat="server" /> <asp:TextBox ID="Edit_txtMargaPasien" runat="server" />
Jenis Kelamin <asp:DropDownList ID="Edit_ddlJenisKelamin" runat="server" /><br />
Tgl. Lahir <uc:calendarModule2 ID="Edit_calTglLahir" runat="server" /> <asp:TextBox ID="Edit_txtTglLahir" runat="server" />
Umur <asp:TextBox ID="Edit_txtUmurTahun" runat="server" Columns="3" /> th <asp:TextBox ID="Edit_txtUmurBulan" runat="server" Columns="3" /> bl <asp:TextBox ID="Edit_txtUmurHari" runat="server" Columns="3" /> hr<br />
Telepon <asp:TextBox ID="Edit_txtNoTelpon" runat="server" /> HP <asp:TextBox ID="Edit_txtNoHP" runat="server" />
Catatan Klinis <asp:TextBox ID="Edit_txtCatatanKlinis" runat="server" /><br />
<asp:Panel ID="pnlTglRencanaRealisasiRI" runat="server">Rencana Realisasi <uc:calendarModule2 ID="Edit_calTglRencanaRealisasi" runat="server" /></asp:Panel>
Jam Rencana <ew:MaskedTextBox ID="Edit_txtJamRencana" runat="server" Mask="99:99" />
Lokasi Pelayanan <asp:DropDownList ID="ddlLokasiPelayanan" runat="server" />
<asp:DataGrid ID="gridDetailOrder" runat="server" AutoGenerateColumns="false"
 OnItemCreated="gridDetailOrder_OnItemCreated" OnItemDataBound="gridDetailOrder_OnItemDataBound"
 OnEditCommand="gridDetailOrder_OnEditCommand" OnUpdateCommand="gridDetailOrder_OnUpdateCommand" OnCancelCommand="gridDetailOrder_OnCancelCommand">
<Columns>
<asp:EditCommandColumn EditText="Ubah" UpdateText="Simpan" CancelText="Batal" />
<asp:TemplateColumn HeaderText="No. Appointment"><ItemTemplate><asp:Label ID="_lblNoAppointment" runat="server" Text='<%# Eval("NoAppointment") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Layanan"><ItemTemplate><asp:Label ID="_lblKdLayan" runat="server" Text='<%# Eval("KdLayan") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Resep"><ItemTemplate><asp:Label ID="_lblResep" runat="server" Text='<%# Eval("Resep") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tgl. / Jam Appointment">
<ItemTemplate><%# Eval("TglAppointment", "{0:dd-MM-yyyy}") %> <%# Eval("JamAppointment") %></ItemTemplate>
<EditItemTemplate><uc:calendarModule2 ID="__calTglAppointment" runat="server" /> <asp:TextBox ID="__txtJamAppointment" runat="server" Text='<%# Eval("JamAppointment") %>' Columns="5" />
<asp:LinkButton ID="__lbtnInfoAppointment" runat="server" CommandName="__InfoAppointmentPMedis" Text="Info" CausesValidation="false" /></EditItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Status">
<ItemTemplate><asp:Label ID="_lblKdStatus" runat="server" Text='<%# Eval("KdStatus") %>' /></ItemTemplate>
<EditItemTemplate><asp:Label ID="_lblKdStatus" runat="server" Text='<%# Eval("KdStatus") %>' Visible="false" /><asp:DropDownList ID="__ddlStatus" runat="server" /></EditItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tutup"><ItemTemplate><asp:CheckBox ID="_chkTutup" runat="server" Enabled="false" Checked='<%# DRAVANIX.Common.ProcessNull.GetBoolean(Eval("Tutup")) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tgl. Realisasi"><ItemTemplate><asp:Label ID="_lblTglRealisasi" runat="server" Text='<%# Eval("TglRealisasi", "{0:dd-MM-yyyy}") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="Edit_btnSave" runat="server" Text="Simpan" CausesValidation="false" /> <asp:Button ID="Edit_btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</fieldset>
</asp:Panel>
<asp:Panel ID="pnlEditWorkListAppointment" runat="server">
<fieldset><legend>Appointment</legend>
No. Order <asp:TextBox ID="txtNoJO" runat="server" ReadOnly="true" />
No. Registrasi <asp:TextBox ID="txtNoReg" runat="server" ReadOnly="true" />
Tgl. Order <asp:TextBox ID="txtTglOrder" runat="server" ReadOnly="true" /><br />
Asal Pasien <asp:DropDownList ID="ddlAsalPasienApp" runat="server" />
Unit <asp:TextBox ID="txtKdUnit" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmUnit" runat="server" ReadOnly="true" />
Penunjang <asp:TextBox ID="txtKdPMedis" runat="server" ReadOnly="true" /> <asp:TextBox ID="txtNmPMedis" runat="server" ReadOnly="true" /><br />
<asp:LinkButton ID="lbtnNomorRekamMedis" runat="server" Text="No. RM" CausesValidation="false" /> <asp:TextBox ID="txtNoRM" runat="server" AutoPostBack="true" />
<asp:RequiredFieldValidator ID="rfvAddNewRowPelayanan_NoRM" runat="server" ControlToValidate="txtNoRM" ErrorMessage="No. RM harus diisi" Display="Dynamic" />
Nama <asp:TextBox ID="txtNmPasien" runat="server" /> <asp:TextBox ID="txtMargaPasien" runat="server" />
Jenis Kelamin <asp:DropDownList ID="ddlJenisKelamin" runat="server" /><br />
Tgl. Lahir <uc:calendarModule2 ID="calTglLahir" runat="server" /> <asp:TextBox ID="txtTglLahir" runat="server" />
Umur <asp:TextBox ID="txtUmurTahun" runat="server" Columns="3" /> th <asp:TextBox ID="txtUmurBulan" runat="server" Columns="3" /> bl <asp:TextBox ID="txtUmurHari" runat="server" Columns="3" /> hr<br />
Telepon <asp:TextBox ID="txtNoTelpon" runat="server" /> HP <asp:TextBox ID="txtNoHP" runat="server" />
Catatan Klinis <asp:TextBox ID="txtCatatanKlinis" runat="server" /><br />
Jam Rencana <ew:MaskedTextBox ID="txtJamRencana" runat="server" Mask="99:99" />
<asp:RequiredFieldValidator ID="rfvAddNewRowPelayanan_JamRencana" runat="server" ControlToValidate="txtJamRencana" ErrorMessage="Jam rencana harus diisi" Display="Dynamic" />
<br /><asp:Button ID="btnSaveApp" runat="server" Text="Simpan" /> <asp:Button ID="btnCancel" runat="server" Text="Batal" CausesValidation="false" />
</fieldset>
</asp:Panel>
</form>
</body>
</html>
