<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.Main" %>
<!DOCTYPE html>
<html>
<head><title>DRAVANIX</title><link rel="stylesheet" href="menu.css" /></head>
<body>
<form id="form1" runat="server">
<%= DRAVANIX.Web.CommonFunction.CreateMenu(DRAVANIX.Web.CommonFunction.TableMenuAuthorization(LoggedOnUserGroupID, DRAVANIX.Common.HisConfiguration.AppId)) %>
</form>
</body>
</html>
