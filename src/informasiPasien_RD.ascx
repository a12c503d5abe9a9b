<%@ Control Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.InformasiPasienRD_incl" %>
