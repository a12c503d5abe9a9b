<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.Secure.Master.AnggotaInstansi" %>
<%@ Register TagPrefix="ew" Namespace="eWorld.UI" Assembly="eWorld.UI" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Anggota Instansi</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Anggota Instansi</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<table>
<tr><td>Instansi</td><td><ew:MaskedTextBox ID="txtkdinstansi" runat="server" AutoPostBack="true" MaxLength="10" />
<asp:LinkButton ID="lbtnkdinstansi" runat="server" CausesValidation="false">...</asp:LinkButton>
<asp:Label ID="lblnminstansi" runat="server" /></td></tr>
<tr><td>No. Anggota Instansi</td><td><ew:MaskedTextBox ID="txtNoAnggotaInstansi" runat="server" AutoPostBack="true" MaxLength="20" />
<asp:LinkButton ID="lbtnNoAnggotaInstansi" runat="server" CausesValidation="false">...</asp:LinkButton> (kosong: nomor baru)</td></tr>
<tr><td>No. Membership</td><td><asp:TextBox ID="txtNoMembership" runat="server" MaxLength="30" /></td></tr>
<tr><td>Nama Anggota</td><td><asp:TextBox ID="txtNamaAnggota" runat="server" MaxLength="100" /></td></tr>
<tr><td>No. RM</td><td><ew:MaskedTextBox ID="txtnorm" runat="server" MaxLength="15" /> <asp:Label ID="lblnmpasien" runat="server" /></td></tr>
<tr><td>No. Anggota Parent</td><td><ew:MaskedTextBox ID="txtNoAnggotaParent" runat="server" AutoPostBack="true" MaxLength="20" />
<asp:Label ID="lblnmAnggotaparent" runat="server" /></td></tr>
<tr><td>Status Hubungan</td><td><asp:DropDownList ID="ddlStatusHubungan" runat="server" /></td></tr>
<tr><td>Keterangan</td><td><asp:TextBox ID="txtKeterangan" runat="server" MaxLength="100" /></td></tr>
<tr><td>Berlaku s/d</td><td><asp:TextBox ID="txtTglBerlaku" runat="server" ReadOnly="true" />
<asp:CheckBox ID="chkAktif" runat="server" Text="Aktif" Enabled="false" /></td></tr>
</table>
Anggota instansi:
<asp:DataGrid ID="grdAnggotaInstansi" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn HeaderText="No. Anggota"><ItemTemplate><asp:LinkButton ID="lbtnNoAnggotaInstansi" runat="server" CommandName="__select" CausesValidation="false" Text='<%# Eval("NoAnggotaInst") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Nama Anggota" DataField="NamaAnggota" />
<asp:BoundColumn HeaderText="No. Membership" DataField="NoMembership" />
<asp:BoundColumn HeaderText="No. RM" DataField="norm" />
<asp:BoundColumn HeaderText="No. Anggota Parent" DataField="ParentNoAnggota" />
<asp:BoundColumn HeaderText="Status Hubungan" DataField="StatusHubungan" />
</Columns>
</asp:DataGrid>
Anggota terkait:
<asp:DataGrid ID="grdAnggotaInstansiTerkait" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn HeaderText="No. Anggota" DataField="NoAnggotaInst" />
<asp:BoundColumn HeaderText="Nama Anggota" DataField="NamaAnggota" />
<asp:BoundColumn HeaderText="Status Hubungan" DataField="StatusHubungan" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
