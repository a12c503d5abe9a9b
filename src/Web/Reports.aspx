<%@ Page Language="vb" AutoEventWireup="false" Inherits="DRAVANIX.Web.Reports" %>
<%@ Register TagPrefix="uc" TagName="CSSToolbar" Src="~/CSSToolbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="calendarModule2" Src="~/Web/calendarModule2.ascx" %>
<!DOCTYPE html>
<html>
<head><title>Laporan</title>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/JSDLGGlobalVar.aspx"></script>
<script type="text/javascript" src="<%= DRAVANIX.Web.PageBase.UrlBase %>/dravanix.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<h3>Laporan</h3>
<uc:CSSToolbar ID="CSSToolbar" runat="server" />
<table><tr><td style="vertical-align:top">
<asp:TreeView ID="trvReport" runat="server" />
</td><td style="vertical-align:top">
<h4><asp:Label ID="lblReportDesc" runat="server" /></h4>
<%-- The filter panels: Reports.ReadQueryString.aspx.vb shows the ones the address names (pd1=True ...). --%>
<asp:Panel ID="panel1" runat="server">
<asp:Panel ID="pd1" runat="server" Visible="false"><table>
<tr><td>Periode</td><td><uc:calendarModule2 ID="calStart" runat="server" /></td></tr>
<tr><td>s/d</td><td><uc:calendarModule2 ID="calEnd" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd11" runat="server" Visible="false"><table>
<tr><td>Periode</td><td><uc:calendarModule2 ID="calStart2" runat="server" /></td></tr>
<tr><td>s/d</td><td><uc:calendarModule2 ID="calEnd2" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd2" runat="server" Visible="false"><table>
<tr><td>Tanggal</td><td><uc:calendarModule2 ID="calDate" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd3" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudangAwal" runat="server" AutoPostBack="true" /> <asp:Label ID="lblGudang" runat="server" /></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlGudangAkhir" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiAwal" runat="server" /></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlLokasiAkhir" runat="server" /></td></tr>
<tr><td>Kode Gudang</td><td><asp:TextBox ID="txtGudangAwal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangAwal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblKdGudangAwal" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangAwal" runat="server" ControlToValidate="txtGudangAwal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtGudangAkhir" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangAkhir" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblKdGudangAkhir" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangAkhir" runat="server" ControlToValidate="txtGudangAkhir" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd4" runat="server" Visible="false"><table>
<tr><td>Item</td><td><asp:TextBox ID="txtItemMulai" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnItemMulai" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblItemMulai" runat="server" /> <asp:RequiredFieldValidator ID="rfldItemMulai" runat="server" ControlToValidate="txtItemMulai" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtItemSampai" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnItemSampai" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblItemSampai" runat="server" /> <asp:RequiredFieldValidator ID="rfldItemSampai" runat="server" ControlToValidate="txtItemSampai" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkAllItem" runat="server" Text="Semua item" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd4a" runat="server" Visible="false"><table>
<tr><td>Item</td><td><asp:TextBox ID="txtKdItem" runat="server" /> <asp:LinkButton ID="lnkKdItem" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblNmItem" runat="server" /> <asp:RequiredFieldValidator ID="rfldKdItem" runat="server" ControlToValidate="txtKdItem" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd4aCR" runat="server" Visible="false"><table>
<tr><td>Item</td><td><asp:TextBox ID="txtKdItemCR" runat="server" /> <asp:LinkButton ID="lnkKdItemCR" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblNmItemCR" runat="server" /> <asp:CheckBox ID="chkAllItemCR" runat="server" Text="Semua item" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd5" runat="server" Visible="false"><table>
<tr><td>Jenis Penyesuaian</td><td><asp:DropDownList ID="ddlJenisAdjust" runat="server" /> <asp:CheckBox ID="chkAllAdjust" runat="server" Text="Semua" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd6" runat="server" Visible="false"><table>
<tr><td>Jenis Distribusi</td><td><asp:DropDownList ID="ddlJenisDistribusi" runat="server" /> <asp:CheckBox ID="chkAllDist" runat="server" Text="Semua" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd7" runat="server" Visible="false"><table>
<tr><td>Supplier</td><td><asp:TextBox ID="txtSuppStart" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnSuppStart" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblSuppStart" runat="server" /> <asp:RequiredFieldValidator ID="rfldSuppStart" runat="server" ControlToValidate="txtSuppStart" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtSuppEnd" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnSuppEnd" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblSuppEnd" runat="server" /> <asp:RequiredFieldValidator ID="rfldSuppEnd" runat="server" ControlToValidate="txtSuppEnd" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkSuppAll" runat="server" Text="Semua supplier" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd8" runat="server" Visible="false"><table>
<tr><td>User</td><td><asp:TextBox ID="txtUser" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd9" runat="server" Visible="false"><table>
<tr><td>Group Item</td><td><asp:DropDownList ID="ddlGrpStart" runat="server" /></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlGrpEnd" runat="server" /> <asp:CheckBox ID="chkAllGrp" runat="server" Text="Semua" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd10" runat="server" Visible="false"><table>
<tr><td>Gudang Asal</td><td><asp:TextBox ID="txtGudangAsal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangAsal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblGudangAsal" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangAsal" runat="server" ControlToValidate="txtGudangAsal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>Gudang Tujuan</td><td><asp:TextBox ID="txtGudangTujuan" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangTujuan" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblGudangTujuan" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangTujuan" runat="server" ControlToValidate="txtGudangTujuan" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd12" runat="server" Visible="false"><table>
<tr><td>Tampilan</td><td><asp:RadioButtonList ID="rbReportType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="sum" Selected="true">Summary</asp:ListItem><asp:ListItem Value="det">Detail</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd13" runat="server" Visible="false"><table>
<tr><td>Kasir</td><td><asp:RadioButtonList ID="rbKasirType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="per" Selected="true">Per Kasir</asp:ListItem><asp:ListItem Value="all">Semua Kasir</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd14" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlKdGudang" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="chkAllGudang1" runat="server" Text="Semua gudang" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasi" runat="server" /> <asp:CheckBox ID="chkAllLokasi1" runat="server" Text="Semua lokasi" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd14CR" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlKdGudangCR" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="chkAllGudang1CR" runat="server" Text="Semua gudang" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiCR" runat="server" /> <asp:CheckBox ID="chkAllLokasi1CR" runat="server" Text="Semua lokasi" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd17" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:TextBox ID="txtGudangStart" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangStart" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblGudangStart" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangStart" runat="server" ControlToValidate="txtGudangStart" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtGudangEnd" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnGudangEnd" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblGudangEnd" runat="server" /> <asp:RequiredFieldValidator ID="rfldGudangEnd" runat="server" ControlToValidate="txtGudangEnd" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd18" runat="server" Visible="false"><table>
<tr><td>Perusahaan</td><td><asp:TextBox ID="txtInstansiAwal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnInstansiAwal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblInstansiAwal" runat="server" /> <asp:RequiredFieldValidator ID="rfldInstansiAwal" runat="server" ControlToValidate="txtInstansiAwal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtInstansiAkhir" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnInstansiAkhir" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblInstansiAkhir" runat="server" /> <asp:RequiredFieldValidator ID="rfldInstansiAkhir" runat="server" ControlToValidate="txtInstansiAkhir" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd20" runat="server" Visible="false"><table>
<tr><td>Tahun</td><td><asp:DropDownList ID="ddlthn" runat="server"><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd21" runat="server" Visible="false"><table>
<tr><td>Bulan</td><td><asp:DropDownList ID="ddlBlnAwal" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlBlnAkhir" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd22" runat="server" Visible="false"><table>
<tr><td>Bulan / Tahun</td><td><asp:DropDownList ID="ddlBulanAwal" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddlTahunAwal" runat="server"><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlBulanAkhir" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddlTahunAkhir" runat="server"><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd23" runat="server" Visible="false"><table>
<tr><td>Jenis Resep</td><td><asp:DropDownList ID="ddlJenisResep" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd24" runat="server" Visible="false"><table>
<tr><td>Jenis Resep</td><td><asp:DropDownList ID="ddlJenisResepApp" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd25" runat="server" Visible="false"><table>
<tr><td>Jenis Resep</td><td><asp:DropDownList ID="ddlJenisResep2" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd26" runat="server" Visible="false"><table>
<tr><td>Status ABC</td><td><asp:RadioButtonList ID="rbStatusABCType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="n" Selected="true">Nilai</asp:ListItem><asp:ListItem Value="q">Quantity</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd27" runat="server" Visible="false"><table>
<tr><td>Shift</td><td><asp:DropDownList ID="ddlShift" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd28" runat="server" Visible="false"><table>
<tr><td>Laporan</td><td><asp:RadioButtonList ID="rbReturObatAlkes" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="retur" Selected="true">Retur</asp:ListItem><asp:ListItem Value="supplier">Pembelian per Supplier</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd29" runat="server" Visible="false"><table>
<tr><td>Cabang Asal</td><td><asp:TextBox ID="txtCabangAsal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnCabangAsal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblCabangAsal" runat="server" /> <asp:RequiredFieldValidator ID="rfldCabangAsal" runat="server" ControlToValidate="txtCabangAsal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>Cabang Tujuan</td><td><asp:TextBox ID="txtCabangTujuan" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnCabangTujuan" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblCabangTujuan" runat="server" /> <asp:RequiredFieldValidator ID="rfldCabangTujuan" runat="server" ControlToValidate="txtCabangTujuan" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd30" runat="server" Visible="false"><table>
<tr><td>Bulan / Tahun</td><td><asp:DropDownList ID="ddlBulan" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddlTahun" runat="server"><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd31" runat="server" Visible="false"><table>
<tr><td>Cabang</td><td><asp:TextBox ID="txtCabang" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtnCabang" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblCabang" runat="server" /> <asp:RequiredFieldValidator ID="rfldCabang" runat="server" ControlToValidate="txtCabang" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd32" runat="server" Visible="false"><table>
<tr><td>Tampilan</td><td><asp:RadioButtonList ID="rbReportType2" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="item" Selected="true">Per Item</asp:ListItem><asp:ListItem Value="cabang">Per Cabang</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd33" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudangId" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiIdAwal" runat="server" /></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlLokasiIdAkhir" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd33a" runat="server" Visible="false"><table>
<tr><td></td><td><asp:CheckBox ID="chkAllLokasi" runat="server" Text="Semua lokasi" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd34" runat="server" Visible="false"><table>
<tr><td>Jenis Distribusi</td><td><asp:DropDownList ID="ddlJnsDistribusi" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd34CR" runat="server" Visible="false"><table>
<tr><td>Jenis Distribusi</td><td><asp:DropDownList ID="ddlJnsDistribusiCR" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd35" runat="server" Visible="false"><table>
<tr><td>Tipe Pasien</td><td><asp:DropDownList ID="rbPasienType" runat="server"><asp:ListItem Value="">Semua</asp:ListItem><asp:ListItem Value="RJ">Rawat Jalan</asp:ListItem><asp:ListItem Value="RI">Rawat Inap</asp:ListItem><asp:ListItem Value="RD">Rawat Darurat</asp:ListItem><asp:ListItem Value="FM">Bebas</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd35CR" runat="server" Visible="false"><table>
<tr><td>Tipe Pasien</td><td><asp:DropDownList ID="rbPasienTypeCR" runat="server"><asp:ListItem Value="">Semua</asp:ListItem><asp:ListItem Value="RJ">Rawat Jalan</asp:ListItem><asp:ListItem Value="RI">Rawat Inap</asp:ListItem><asp:ListItem Value="RD">Rawat Darurat</asp:ListItem><asp:ListItem Value="FM">Bebas</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd36" runat="server" Visible="false"><table>
<tr><td>Shift</td><td><asp:DropDownList ID="ddlResepShift" runat="server"><asp:ListItem Value="1">Shift 1</asp:ListItem><asp:ListItem Value="2">Shift 2</asp:ListItem><asp:ListItem Value="3">Shift 3</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>Jenis Resep</td><td><asp:RadioButtonList ID="rbResepType" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Semua</asp:ListItem><asp:ListItem Value="1">Racikan</asp:ListItem><asp:ListItem Value="2">Non Racikan</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd37" runat="server" Visible="false"><table>
<tr><td>Kelompok</td><td><asp:RadioButtonList ID="rbPembelian" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Per Supplier</asp:ListItem><asp:ListItem Value="1">Per Item</asp:ListItem><asp:ListItem Value="2">Per Tanggal</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd50" runat="server" Visible="false"><table>
<tr><td>Kategori Item</td><td><asp:DropDownList ID="ddlktrItem" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd51" runat="server" Visible="false"><table>
<tr><td>Jenis Item</td><td><asp:DropDownList ID="ddljnsItem" runat="server" /> <asp:CheckBox ID="chkAllJnsItem" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd60" runat="server" Visible="false"><table>
<tr><td>Group Item</td><td><asp:DropDownList ID="ddlGroupItem" runat="server" /> <asp:CheckBox ID="chkAllGroupItem" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd60CR" runat="server" Visible="false"><table>
<tr><td>Group Item</td><td><asp:DropDownList ID="ddlGroupItemCR" runat="server" /> <asp:CheckBox ID="chkAllGroupItemCR" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd61" runat="server" Visible="false"><table>
<tr><td>Jenis Pemesanan</td><td><asp:DropDownList ID="ddlJenisPurchaseOrder" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd88" runat="server" Visible="false"><table>
<tr><td>Jumlah Hari</td><td><asp:TextBox ID="txtnhari" runat="server" AutoPostBack="true" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd89" runat="server" Visible="false"><table>
<tr><td>Tipe Transaksi</td><td><asp:DropDownList ID="ddlTipeTransaksi" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd92" runat="server" Visible="false"><table>
<tr><td></td><td><asp:CheckBox ID="chkhanyastock" runat="server" Text="Hanya item yang ada stok" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd94" runat="server" Visible="false"><table>
<tr><td>Bulan / Tahun</td><td><asp:DropDownList ID="ddlBln" runat="server"><asp:ListItem Value="1">Januari</asp:ListItem><asp:ListItem Value="2">Februari</asp:ListItem><asp:ListItem Value="3">Maret</asp:ListItem><asp:ListItem Value="4">April</asp:ListItem><asp:ListItem Value="5">Mei</asp:ListItem><asp:ListItem Value="6">Juni</asp:ListItem><asp:ListItem Value="7">Juli</asp:ListItem><asp:ListItem Value="8">Agustus</asp:ListItem><asp:ListItem Value="9">September</asp:ListItem><asp:ListItem Value="10">Oktober</asp:ListItem><asp:ListItem Value="11">November</asp:ListItem><asp:ListItem Value="12">Desember</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddlblnTahun" runat="server"><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd95" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudangIdSatu" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>Lokasi</td><td><asp:DropDownList ID="ddlLokasiIdAwalSatu" runat="server" /> <asp:CheckBox ID="chkAllLokasi2" runat="server" Text="Semua lokasi" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd96" runat="server" Visible="false"><table>
<tr><td>Status PO</td><td><asp:DropDownList ID="ddlStatusPO" runat="server" /> <asp:CheckBox ID="chkAllStatusPO" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd96CR" runat="server" Visible="false"><table>
<tr><td>Status PO</td><td><asp:DropDownList ID="ddlStatusPOCR" runat="server" /> <asp:CheckBox ID="chkAllStatusPOCR" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd97" runat="server" Visible="false"><table>
<tr><td>Jenis</td><td><asp:RadioButtonList ID="rbStatDin" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="S" Selected="true">Statis</asp:ListItem><asp:ListItem Value="D">Dinamis</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd98" runat="server" Visible="false"><table>
<tr><td>Group Item</td><td><asp:TextBox ID="txtgroupitemawal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtngroupitemawal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblgroupitemawal" runat="server" /> <asp:RequiredFieldValidator ID="rfldgroupitemawal" runat="server" ControlToValidate="txtgroupitemawal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtgroupitemakhir" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtngroupitemakhir" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lblgroupitemakhir" runat="server" /> <asp:RequiredFieldValidator ID="rfldgroupitemakhir" runat="server" ControlToValidate="txtgroupitemakhir" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pd99" runat="server" Visible="false"><table>
<tr><td>Unit Bagian</td><td><asp:TextBox ID="txtdataunitbagianawal" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtndataunitbagianawal" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lbldataunitbagianawal" runat="server" /> <asp:RequiredFieldValidator ID="rflddataunitbagianawal" runat="server" ControlToValidate="txtdataunitbagianawal" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
<tr><td>s/d</td><td><asp:TextBox ID="txtdataunitbagianakhir" runat="server" AutoPostBack="true" /> <asp:LinkButton ID="lbtndataunitbagianakhir" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:Label ID="lbldataunitbagianakhir" runat="server" /> <asp:RequiredFieldValidator ID="rflddataunitbagianakhir" runat="server" ControlToValidate="txtdataunitbagianakhir" ErrorMessage="harus diisi" Display="Dynamic" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdGudang" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlKdGudangAwal" runat="server" /></td></tr>
<tr><td>s/d</td><td><asp:DropDownList ID="ddlKdGudangAkhir" runat="server" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdGudangSingle" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudangSingle" runat="server" /> <asp:CheckBox ID="chkAllGudang" runat="server" Text="Semua gudang" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdGudangSingleCR" runat="server" Visible="false"><table>
<tr><td>Gudang</td><td><asp:DropDownList ID="ddlGudangSingleCR" runat="server" /> <asp:CheckBox ID="chkAllGudangCR" runat="server" Text="Semua gudang" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdSupplier" runat="server" Visible="false"><table>
<tr><td>Supplier</td><td><asp:TextBox ID="txtSupplier" runat="server" /> <asp:LinkButton ID="lnkSupplier" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:RequiredFieldValidator ID="rflSupplier" runat="server" ControlToValidate="txtSupplier" ErrorMessage="harus diisi" Display="Dynamic" /> <asp:CheckBox ID="chkAllSupplier" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdSupplierCR" runat="server" Visible="false"><table>
<tr><td>Supplier</td><td><asp:TextBox ID="txtSupplierCR" runat="server" /> <asp:LinkButton ID="lnkSupplierCR" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:RequiredFieldValidator ID="rflSupplierCR" runat="server" ControlToValidate="txtSupplierCR" ErrorMessage="harus diisi" Display="Dynamic" /> <asp:CheckBox ID="chkAllSupplierCR" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdPdLine" runat="server" Visible="false"><table>
<tr><td>Kelompok Item</td><td><asp:DropDownList ID="ddlPdLine" runat="server" /> <asp:CheckBox ID="chkAllPdLine" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdPdLineCR" runat="server" Visible="false"><table>
<tr><td>Kelompok Item</td><td><asp:DropDownList ID="ddlPdLineCR" runat="server" /> <asp:CheckBox ID="chkAllPdLineCR" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdBagian" runat="server" Visible="false"><table>
<tr><td>Bagian</td><td><asp:DropDownList ID="ddlBagian" runat="server" /> <asp:CheckBox ID="chkAllBagian" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdStatusPermintaan" runat="server" Visible="false"><table>
<tr><td>Status Permintaan</td><td><asp:RadioButtonList ID="rbStatusPermintaan" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Semua</asp:ListItem><asp:ListItem Value="1">Belum Diproses</asp:ListItem><asp:ListItem Value="2">Sudah Diproses</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdStatusApproval" runat="server" Visible="false"><table>
<tr><td>Status Approval</td><td><asp:RadioButtonList ID="rbStatusApproval" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Semua</asp:ListItem><asp:ListItem Value="1">Belum Approve</asp:ListItem><asp:ListItem Value="2">Sudah Approve</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdStatusOutstanding" runat="server" Visible="false"><table>
<tr><td>Status Outstanding</td><td><asp:RadioButtonList ID="rbStatusOutstanding" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Semua</asp:ListItem><asp:ListItem Value="1">Outstanding</asp:ListItem><asp:ListItem Value="2">Selesai</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdSelisih" runat="server" Visible="false"><table>
<tr><td>Selisih</td><td><asp:RadioButtonList ID="rbSelisih" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="0" Selected="true">Semua</asp:ListItem><asp:ListItem Value="1">Ada Selisih</asp:ListItem><asp:ListItem Value="2">Tanpa Selisih</asp:ListItem></asp:RadioButtonList></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdTrans" runat="server" Visible="false"><table>
<tr><td>Transaksi</td><td><asp:DropDownList ID="ddlTrans" runat="server" /> <asp:CheckBox ID="chkAllTrans" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdDokter" runat="server" Visible="false"><table>
<tr><td>Dokter</td><td><asp:TextBox ID="txtDokter" runat="server" /> <asp:LinkButton ID="lnkDokter" runat="server" CausesValidation="false">...</asp:LinkButton> <asp:RequiredFieldValidator ID="rflDokter" runat="server" ControlToValidate="txtDokter" ErrorMessage="harus diisi" Display="Dynamic" /> <asp:CheckBox ID="chkAllDokter" runat="server" Text="Semua" /></td></tr>
</table></asp:Panel>
<asp:Panel ID="pdkontrak" runat="server" Visible="false"><table>
<tr><td>Produsen</td><td><asp:TextBox ID="txtKodeProdusen" runat="server" /> <asp:LinkButton ID="lbtnKodeProdusen" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
<tr><td>No. Kontrak</td><td><asp:TextBox ID="txtNoKontrak" runat="server" /> <asp:LinkButton ID="lbtnNoKontrak" runat="server" CausesValidation="false">...</asp:LinkButton></td></tr>
</table></asp:Panel>
</asp:Panel>
<asp:Button ID="btnPreview1" runat="server" Text="Preview" />
</td></tr></table>
</form>
</body>
</html>
