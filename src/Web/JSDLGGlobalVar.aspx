<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.JSDLGGlobalVar" ContentType="text/javascript" EnableViewState="false" %>
