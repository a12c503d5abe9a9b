<%@ Application Inherits="DRAVANIX.Global" Language="VB" %>
