<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.CSSToolbar" %>
<div class="toolbar">
<asp:Panel ID="TMPnlNew" runat="server" style="display:inline"><asp:LinkButton ID="lbtnNew" runat="server" CausesValidation="false">Baru</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlSave" runat="server" style="display:inline"><asp:LinkButton ID="lbtnSave" runat="server">Simpan</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlDelete" runat="server" style="display:inline"><asp:LinkButton ID="lbtnDelete" runat="server" CausesValidation="false">Hapus</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlApprove" runat="server" style="display:inline"><asp:LinkButton ID="lbtnApprove" runat="server" CausesValidation="false">Approve</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlVoid" runat="server" style="display:inline"><asp:LinkButton ID="lbtnVoid" runat="server" CausesValidation="false">Void</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlPrint" runat="server" style="display:inline"><asp:LinkButton ID="lbtnPrint" runat="server" CausesValidation="false">Cetak</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlPrevious" runat="server" style="display:inline"><asp:LinkButton ID="lbtnPrevious" runat="server" CausesValidation="false">&lt;&lt; Sebelumnya</asp:LinkButton></asp:Panel>
<asp:Panel ID="TMPnlNext" runat="server" style="display:inline"><asp:LinkButton ID="lbtnNext" runat="server" CausesValidation="false">Berikutnya &gt;&gt;</asp:LinkButton></asp:Panel>
<asp:CheckBox ID="chkIsAllowAdd" runat="server" Checked="true" Visible="false" />
<asp:CheckBox ID="chkIsAllowEdit" runat="server" Checked="true" Visible="false" />
<asp:CheckBox ID="chkIsAllowDelete" runat="server" Checked="true" Visible="false" />
<asp:CheckBox ID="chkIsAllowApprove" runat="server" Checked="true" Visible="false" />
<asp:CheckBox ID="chkIsAllowVoid" runat="server" Checked="true" Visible="false" />
<asp:CheckBox ID="chkIsAllowPrint" runat="server" Checked="true" Visible="false" />
<asp:Label ID="lblMenuID" runat="server" Visible="false" />
</div>
