Option Strict On
Option Explicit On

Namespace Web.secure.transaksi.Pelayanan.PenjualanBP.PenjualanBP
Partial Public Class PenjualanC

    '''<summary>
    '''panelPPn control.
    '''</summary>
    Protected WithEvents panelPPn As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''calTanggalFakturPajak control.
    '''</summary>
    Protected WithEvents calTanggalFakturPajak As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

    '''<summary>
    '''pnlposting control.
    '''</summary>
    Protected WithEvents pnlposting As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlvoid control.
    '''</summary>
    Protected WithEvents pnlvoid As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''PembBebas_AddNewRow_txtCounter control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lBtnNoBukti control.
    '''</summary>
    Protected WithEvents lBtnNoBukti As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNoBukti control.
    '''</summary>
    Protected WithEvents txtNoBukti As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTanggal control.
    '''</summary>
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoSp control.
    '''</summary>
    Protected WithEvents txtNoSp As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKeterangan control.
    '''</summary>
    Protected WithEvents lblKeterangan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnKodeGudang control.
    '''</summary>
    Protected WithEvents lbtnKodeGudang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeGudang control.
    '''</summary>
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKodeGudang control.
    '''</summary>
    Protected WithEvents rfvKodeGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblNamaGudang control.
    '''</summary>
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblLokasi control.
    '''</summary>
    Protected WithEvents lblLokasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLokasi control.
    '''</summary>
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtNoFPajak control.
    '''</summary>
    Protected WithEvents txtNoFPajak As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPosting control.
    '''</summary>
    Protected WithEvents chkPosting As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPPn control.
    '''</summary>
    Protected WithEvents chkPPn As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblAlamat control.
    '''</summary>
    Protected WithEvents lblAlamat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblKota control.
    '''</summary>
    Protected WithEvents lblKota As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTelepon control.
    '''</summary>
    Protected WithEvents lblTelepon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblFax control.
    '''</summary>
    Protected WithEvents lblFax As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblKodePos control.
    '''</summary>
    Protected WithEvents lblKodePos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblContact control.
    '''</summary>
    Protected WithEvents lblContact As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''PembBebas_AddNewRow_txtKodeItem control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_AddNewRow_lblNamaItem control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PembBebas_AddNewRow_txtKuantitas control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvKuantitas control.
    '''</summary>
    Protected WithEvents cvKuantitas As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvKuantitas1 control.
    '''</summary>
    Protected WithEvents cvKuantitas1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''PembBebas_AddNewRow_ddlSatuan control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PembBebas_AddNewRow_txtFaktor control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_AddNewRow_txtharga control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvHarga control.
    '''</summary>
    Protected WithEvents cvHarga As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''PembBebas_AddNewRow_chkPPN control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_chkPPN As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''PembBebas_AddNewRow_txtDiskon control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rvDiskon control.
    '''</summary>
    Protected WithEvents rvDiskon As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''cvDiskon control.
    '''</summary>
    Protected WithEvents cvDiskon As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''PembBebas_AddNewRow_txtExpired control.
    '''</summary>
    Protected WithEvents PembBebas_AddNewRow_txtExpired As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_btnAddNewRow control.
    '''</summary>
    Protected WithEvents PembBebas_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PembBebas_btnDone control.
    '''</summary>
    Protected WithEvents PembBebas_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelPembBebasAddNewRow control.
    '''</summary>
    Protected WithEvents panelPembBebasAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPembBebas control.
    '''</summary>
    Protected WithEvents gridPembBebas As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblTotal control.
    '''</summary>
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblDiskon control.
    '''</summary>
    Protected WithEvents lblDiskon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKetPPn control.
    '''</summary>
    Protected WithEvents lblKetPPn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPPn control.
    '''</summary>
    Protected WithEvents lblPPn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblTotalAftPPn control.
    '''</summary>
    Protected WithEvents lblTotalAftPPn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''panelHeader control.
    '''</summary>
    Protected WithEvents panelHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnKonversiSatuan control.
    '''</summary>
    Protected WithEvents btnKonversiSatuan As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSupplier control.
    '''</summary>
    Protected WithEvents btnSupplier As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''rfvPenjC_AddNewRow_txtKodeItem control.
    '''</summary>
    Protected WithEvents rfvPenjC_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''PenjC_AddNewRow_txtCounter control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnKodeCustomer control.
    '''</summary>
    Protected WithEvents lbtnKodeCustomer As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeCustomer control.
    '''</summary>
    Protected WithEvents txtKodeCustomer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKodeCustomer control.
    '''</summary>
    Protected WithEvents rfvKodeCustomer As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblInformasiCustomer control.
    '''</summary>
    Protected WithEvents lblInformasiCustomer As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaCustomer control.
    '''</summary>
    Protected WithEvents lblNamaCustomer As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PenjC_AddNewRow_txtKodeItem control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_AddNewRow_lblNamaItem control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_AddNewRow_txtKuantitas control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_AddNewRow_ddlSatuan control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PenjC_AddNewRow_txtFaktor control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_AddNewRow_txtharga control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_AddNewRow_txtDiskon control.
    '''</summary>
    Protected WithEvents PenjC_AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PenjC_btnAddNewRow control.
    '''</summary>
    Protected WithEvents PenjC_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PenjC_btnDone control.
    '''</summary>
    Protected WithEvents PenjC_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelPenjCAddNewRow control.
    '''</summary>
    Protected WithEvents panelPenjCAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPenjC control.
    '''</summary>
    Protected WithEvents gridPenjC As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''btnCetak2 control.
    '''</summary>
    Protected WithEvents btnCetak2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnUnposting control.
    '''</summary>
    Protected WithEvents btnUnposting As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRightPanelPrint control.
    '''</summary>
    Protected WithEvents btnRightPanelPrint As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''rdbCetakan control.
    '''</summary>
    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''txtJmlLabel control.
    '''</summary>
    Protected WithEvents txtJmlLabel As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
