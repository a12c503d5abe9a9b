<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.calendarModule2" %>
<asp:TextBox ID="txtDate" runat="server" Columns="10" MaxLength="10" />
