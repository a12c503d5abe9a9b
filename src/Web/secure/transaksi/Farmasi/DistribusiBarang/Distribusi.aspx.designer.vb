Namespace Web.secure.transaksi.Farmasi.DistribusiBarang
Partial Public Class Distribusi

    '''<summary>
    '''lbtnNoDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNoDistribusi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNodistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNodistribusi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvNodistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvNodistribusi As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTipe control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTipe As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlTipe control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTipe As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkPosting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPosting As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lbtnGudang1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnGudang1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblGudang1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudang1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGudang1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGudang1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvGudang1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvGudang1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblLokasi1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLokasi1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLokasi1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbtnGudang2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnGudang2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblGudang2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudang2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGudang2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGudang2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvGudang2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvGudang2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblLokasi2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLokasi2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLokasi2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKeterangan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFldKdBarang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldKdBarang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvFldKdBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''chkNonStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtFldNmItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldNmItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFldQtyDist control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldQtyDist As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvFldQtyDist control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvFldQtyDist As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''AddNewRow_QtyStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_QtyStock As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFldFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbtnExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnExpired As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtFldExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldExpired As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFldCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DistribusiDt_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DistribusiDt_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DistribusiDt_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DistribusiDt_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gridDistribusiDt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridDistribusiDt As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''panelDistribusiAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelDistribusiAddNewRow As Global.System.Web.UI.WebControls.Panel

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
    '''pnlPosting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPosting As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''PanelCLDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelCLDistribusi As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnCLDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCLDistribusi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCLDistribusi2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCLDistribusi2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSaveDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveDistribusi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridCLDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents GridCLDistribusi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''ValidationSummarySalin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummarySalin As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''listSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents listSearch As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''lbtnAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnAll As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''rfvKode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKode As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''cvQtyGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvQtyGrid As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvQtyGrid2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvQtyGrid2 As Global.System.Web.UI.WebControls.CompareValidator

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
