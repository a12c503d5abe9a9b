<%@ Control Language="vb" AutoEventWireup="false" Inherits="UIControlHelper.leftNavBar" %>
