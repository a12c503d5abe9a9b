<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.PageNavigationControl" %>
