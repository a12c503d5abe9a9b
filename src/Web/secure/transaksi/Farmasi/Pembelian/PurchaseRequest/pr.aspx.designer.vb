Option Strict On
Option Explicit On

Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest
Partial Public Class pr
    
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
    '''cal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cal As Global.DRAVANIX.Web.calendarModule2
    
    '''<summary>
    '''txtJamMinta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtJamMinta As Global.System.Web.UI.WebControls.TextBox
    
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
    '''Info_txtSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Info_txtSatuan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Info_txtQOH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Info_txtQOH As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Info_txtROP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Info_txtROP As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''ddlLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''txtKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKeterangan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Permintaan_AddNewRow_txtCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtCounter As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lbtnKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeSupplier As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''Permintaan_AddNewRow_txtKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtKodeSupplier As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Permintaan_AddNewRow_lblNamaSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_lblNamaSupplier As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''Permintaan_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvPermintaan_AddNewRow_txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPermintaan_AddNewRow_txtKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Permintaan_AddNewRow_lblNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_lblNamaItem As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvPermintaan_AddNewRow_txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPermintaan_AddNewRow_txtNamaItem As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Permintaan_AddNewRow_txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.TextBox
    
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
    '''rfvPermintaan_AddNewRow_txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPermintaan_AddNewRow_txtKuantitas As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Permintaan_AddNewRow_ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''Permintaan_AddNewRow_txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Permintaan_AddNewRow_txtJenisitem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtJenisitem As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Permintaan_AddNewRow_txtharga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtharga As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cvHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvHarga As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''rfvPermintaan_AddNewRow_txtHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPermintaan_AddNewRow_txtHarga As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Permintaan_AddNewRow_txtDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rvDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rvDiskon As Global.System.Web.UI.WebControls.RangeValidator
    
    '''<summary>
    '''cvDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvDiskon As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''rfvPermintaan_AddNewRow_txtDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvPermintaan_AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''Permintaan_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_btnAddNewRow As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''Permintaan_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_btnDone As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''panelPermintaanAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelPermintaanAddNewRow As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''gridPermintaan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPermintaan As Global.System.Web.UI.WebControls.DataGrid
    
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
    '''lblTotalAftDisc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotalAftDisc As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    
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
    '''Permintaan_AddNewRow_txtOPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Permintaan_AddNewRow_txtOPO As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''btnUnposting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUnposting As Global.System.Web.UI.WebControls.Button
    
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
