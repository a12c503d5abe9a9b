Namespace Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai
Partial Public Class pembelianCash

    '''<summary>
    '''lBtnNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnNoBukti As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBukti As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvTanggal As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lbtnKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeGudang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNamaGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKodeGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLokasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKeterangan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKeterangan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPPn As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPosting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPosting As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtNoFPajak control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoFPajak As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTglFPajak control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTglFPajak As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeSupplier As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeSupplier As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKodeSupplier As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblInformasiSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblInformasiSupplier As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaSupplier As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblAlamat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlamat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblKota control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKota As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTelepon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTelepon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFax As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblKodePos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodePos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblContact control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblContact As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''PembBebas_AddNewRow_txtCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvPembBebas_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPembBebas_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''PembBebas_AddNewRow_lblNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvPembBebas_AddNewRow_txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPembBebas_AddNewRow_txtNamaItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''PembBebas_AddNewRow_txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvKuantitas As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvKuantitas1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvKuantitas1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''PembBebas_AddNewRow_txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_AddNewRow_ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PembBebas_AddNewRow_txtharga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvHarga As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''PembBebas_AddNewRow_chkPPN control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_chkPPN As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''PembBebas_AddNewRow_txtDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskon As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''rvDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rvDiskon As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''PembBebas_AddNewRow_txtExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_AddNewRow_txtExpired As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PembBebas_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PembBebas_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PembBebas_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelPembBebasAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelPembBebasAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPembBebas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPembBebas As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''panelHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

    '''<summary>
    '''lblTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblDiskon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPPn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKetPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKetPPn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTotalAftPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotalAftPPn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblJudulTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJudulTotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''btnKonversiSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnKonversiSatuan As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSupplier As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlPosting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPosting As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlVoid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlVoid As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnCetakPembelianTunai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCetakPembelianTunai As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRightPanelPrint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRightPanelPrint As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''rdbCetakan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''txtJmlLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtJmlLabel As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
