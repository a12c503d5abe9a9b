<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.ReOrderSR_List" %>
