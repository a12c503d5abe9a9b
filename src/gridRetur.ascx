<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.gridRetur_Incl" %>
