Namespace Web.secure.transaksi.Farmasi.BarangKonsinyasi.PengembalianKonsinyasi
Partial Public Class pengembalianBrgKonsi

    '''<summary>
    '''Penerimaan_AddNewRow_txtCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lBtnNoPengembalian control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnNoPengembalian As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNoPengembalian control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoPengembalian As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnGudang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNamaGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator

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
    '''rfvLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvLokasi As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''chkPosting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPosting As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPPn As Global.System.Web.UI.WebControls.CheckBox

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
    '''lBtnCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnCounter As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblReferenceNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblReferenceNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Penerimaan_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvPenerimaan_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPenerimaan_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Penerimaan_AddNewRow_txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtNamaItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Penerimaan_AddNewRow_txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox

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
    '''Penerimaan_AddNewRow_ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Penerimaan_AddNewRow_txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Penerimaan_AddNewRow_txtharga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvHarga As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''Penerimaan_AddNewRow_txtDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtDiskonPc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Penerimaan_AddNewRow_txtDiskonRp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtDiskonRp As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rvDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rvDiskonPc As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''cvDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskonPc As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvDiskonRp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskonRp As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''Penerimaan_AddNewRow_txtJumlah control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtJumlah As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Penerimaan_AddNewRow_txtExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtExpired As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Penerimaan_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Penerimaan_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelPenerimaanAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelPenerimaanAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPenerimaan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPenerimaan As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblJudulTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJudulTotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalDiskonDT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalDiskonDT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblHdDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHdDiskonPc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtHdDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHdDiskonPc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblHdDiskonRp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHdDiskonRp As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtHdDiskonRp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHdDiskonRp As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblMaterai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblMaterai As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtMaterai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMaterai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPPn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPPn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblJudulTotalAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJudulTotalAkhir As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTotalAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotalAkhir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtcatatan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtcatatan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''panelHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlposting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlposting As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

    '''<summary>
    '''btnUpdate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUpdate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtReferenceNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReferenceNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''panelSalinFaktur control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelSalinFaktur As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnSalinFaktur control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSalinFaktur As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gridSalinFaktur control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridSalinFaktur As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''btnSaveFaktur control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveFaktur As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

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
