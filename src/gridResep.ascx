<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.gridResep_Incl" %>
