<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.salinpesanan" %>
<!DOCTYPE html>
<html>
<head><title>Salin Pesanan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Salin Pesanan</h3>
Supplier <asp:Label ID="lblKodeSupplier" runat="server" /> <asp:Label ID="lblNamaSupplier" runat="server" />
<asp:DataGrid ID="gridSalinPesanan" runat="server" AutoGenerateColumns="false" DataKeyField="nopesan" AllowPaging="true" PageSize="20"
 OnEditCommand="gridSalinPesanan_OnEditCommand" OnCancelCommand="gridSalinPesanan_OnCancelCommand" OnDeleteCommand="gridSalinPesanan_OnDeleteCommand"
 OnUpdateCommand="gridSalinPesanan_OnUpdateCommand" OnPageIndexChanged="gridSalinPesanan_OnPageIndexChanged">
<Columns>
<asp:TemplateColumn>
<ItemTemplate><asp:LinkButton ID="__lbtnEdit" runat="server" CommandName="Edit" CausesValidation="false">Pilih</asp:LinkButton></ItemTemplate>
<EditItemTemplate><asp:LinkButton ID="__lbtnUpdate" runat="server" CommandName="Update" CausesValidation="false">Salin</asp:LinkButton>
<asp:LinkButton ID="__lbtnCancel" runat="server" CommandName="Cancel" CausesValidation="false">Batal</asp:LinkButton></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="__ibtnDelete" runat="server" CommandName="Delete" CausesValidation="false" AlternateText="Hapus" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="nopesan" HeaderText="No. PO" ReadOnly="true" />
<asp:BoundColumn DataField="tglpesan" HeaderText="Tanggal" DataFormatString="{0:dd-MM-yyyy}" ReadOnly="true" />
<asp:BoundColumn DataField="tglkirim" HeaderText="Kirim" DataFormatString="{0:dd-MM-yyyy}" ReadOnly="true" />
<asp:BoundColumn DataField="catatan" HeaderText="Catatan" ReadOnly="true" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
