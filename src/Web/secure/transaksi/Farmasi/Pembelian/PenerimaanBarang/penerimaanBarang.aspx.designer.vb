Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
Partial Public Class penerimaanBarang
    Inherits PageBase
    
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
    '''lBtnCounterTerima control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnCounterTerima As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lBtnCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnCounter As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''Penerimaan_AddNewRow_chkBonus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_chkBonus As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton
    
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
    '''Penerimaan_AddNewRow_lblNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvPenerimaan_AddNewRow_txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPenerimaan_AddNewRow_txtNamaItem As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtKuantitasPsn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtKuantitasPsn As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    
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
    '''Penerimaan_AddNewRow_txtFaktorPsn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtFaktorPsn As Global.System.Web.UI.WebControls.TextBox
    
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
    '''Penerimaan_AddNewRow_txtDiskonPc2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtDiskonPc2 As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtDiskonRp2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtDiskonRp2 As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rvDiskonPc2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rvDiskonPc2 As Global.System.Web.UI.WebControls.RangeValidator
    
    '''<summary>
    '''cvDiskonPc2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskonPc2 As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''cvDiskonRp2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskonRp2 As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtJumlah control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtJumlah As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtAcc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtAcc As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtNoBatch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtNoBatch As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtExpired As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtKurs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtKurs As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Penerimaan_AddNewRow_txtNoPesan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Penerimaan_AddNewRow_txtNoPesan As Global.System.Web.UI.WebControls.TextBox
    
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
    
End Class
End Namespace
