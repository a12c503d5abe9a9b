Namespace Web.secure.transaksi.Farmasi.Pembelian.ReturPembelian
    Partial Public Class returPemb

        '''<summary>
        '''lBtnNoRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lBtnNoRetur As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''txtNoRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtNoRetur As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''txtTglRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtTglRetur As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''lbtnNoBPB control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lbtnNoBPB As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''txtNoBPB control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtNoBPB As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''rfvNoBPB control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents rfvNoBPB As Global.System.Web.UI.WebControls.RequiredFieldValidator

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
        '''lblCatatan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblCatatan As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''ddlCatatan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ddlCatatan As Global.System.Web.UI.WebControls.DropDownList

        '''<summary>
        '''lblPenggantian control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblPenggantian As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''ddlPenggantian control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ddlPenggantian As Global.System.Web.UI.WebControls.DropDownList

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
        '''lblNamaSupplier control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblNamaSupplier As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''lblInformasiSupplier control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblInformasiSupplier As Global.System.Web.UI.WebControls.Label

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
        '''Retur_AddNewRow_txtCounter control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''lBtnKodeItem control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''Retur_AddNewRow_txtKodeItem control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''rfvRetur_AddNewRow_txtKodeItem control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents rfvRetur_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

        '''<summary>
        '''Retur_AddNewRow_lblNamaItem control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''chkNonStock control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox

        '''<summary>
        '''Retur_AddNewRow_txtKuantitas control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''Retur_AddNewRow_ddlSatuan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

        '''<summary>
        '''Retur_AddNewRow_txtFaktor control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''Retur_AddNewRow_txtExpired control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtExpired As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''Retur_AddnewRow_txtNoBatch control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddnewRow_txtNoBatch As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''Retur_AddNewRow_txtharga control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''Retur_AddNewRow_txtDiskonPc control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtDiskonPc As Global.System.Web.UI.WebControls.TextBox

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
        '''Retur_AddNewRow_txtDiskonPc2 control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_AddNewRow_txtDiskonPc2 As Global.System.Web.UI.WebControls.TextBox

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
        '''Retur_btnAddNewRow control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_btnAddNewRow As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''Retur_btnDone control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents Retur_btnDone As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''panelReturAddNewRow control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents panelReturAddNewRow As Global.System.Web.UI.WebControls.Panel

        '''<summary>
        '''gridRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents gridRetur As Global.System.Web.UI.WebControls.DataGrid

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
        '''lblJudulTotalDiskonDT control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblJudulTotalDiskonDT As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''lblTotalDiskonDT control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblTotalDiskonDT As Global.System.Web.UI.WebControls.TextBox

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
        '''panelSalinRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents panelSalinRetur As Global.System.Web.UI.WebControls.Panel

        '''<summary>
        '''btnSalinRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnSalinRetur As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''btnSaveRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnSaveRetur As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''btnCancel control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''gridSalinRetur control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents gridSalinRetur As Global.System.Web.UI.WebControls.DataGrid

        '''<summary>
        '''CSSToolbar control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

        '''<summary>
        '''pnlPosting control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents pnlPosting As Global.System.Web.UI.WebControls.Panel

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
        '''AddNewRow_QtyStock control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents AddNewRow_QtyStock As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''lblError control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''btnCetakRetPenerimaanTanpaNilai control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnCetakRetPenerimaanTanpaNilai As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''btnCetakRetPenerimaanDenganNilai control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnCetakRetPenerimaanDenganNilai As Global.System.Web.UI.WebControls.Button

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
