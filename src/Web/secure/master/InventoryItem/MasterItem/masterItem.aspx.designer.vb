Option Strict On
Option Explicit On

Namespace Web.secure.master.InventoryItem.MasterItem
Partial Public Class masterItem

    '''<summary>
    '''chkVoucher control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkVoucher As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkDiscountGetVoucher control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDiscountGetVoucher As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lbtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBarcodeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBarcodeID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkApproval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkApproval As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkStatusAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkStatusAktif As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkdiskontrans control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkdiskontrans As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkFormalium control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkFormalium As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNamaItem2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaItem2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlSatuanKecil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlSatuanKecil As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblSatuanKecil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSatuanKecil As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlSatuanBesar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlSatuanBesar As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblSatuanBesar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSatuanBesar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtKadar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKadar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlSatuanKadar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlSatuanKadar As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rbtnSK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnSK As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbtnSP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnSP As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbtnPSK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnPSK As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbtnPSP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnPSP As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbtnDinamis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnDinamis As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbtnStatis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtnStatis As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

    '''<summary>
    '''ddlJenisItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisItem As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLaporanDKK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLaporanDKK As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlProductAccount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlProductAccount As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlGroup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGroup As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlKelompok control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKelompok As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlVEN control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlVEN As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlTender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTender As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtHargaTender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHargaTender As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDiscountTender control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDiscountTender As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMarkupSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMarkupSatuan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlMarkupGroup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlMarkupGroup As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtHET control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHET As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDiscount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDiscount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtDiscPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDiscPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtHJStandart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHJStandart As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtToleransiQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtToleransiQty As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtToleransiNilai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtToleransiNilai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPPn As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblHargaSatuanBesar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHargaSatuanBesar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHargaSatuanKecil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHargaSatuanKecil As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHargaSatuanKecilPPn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHargaSatuanKecilPPn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHargaRata2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHargaRata2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHargaLama control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHargaLama As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblABCStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblABCStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkNonStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeProdusen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeProdusen As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPBF1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPBF1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtPBF2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPBF2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLeadTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLeadTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkCekExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkCekExpired As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtSafetyStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSafetyStock As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSafetyTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSafetyTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblQtyOnOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblQtyOnOrder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtBackward control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBackward As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtForward control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtForward As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeGudang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnProdusen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnProdusen As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnPBF1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnPBF1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnPBF2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnPBF2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblNamaGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblNamaProdusen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaProdusen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPBF1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPBF1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnKonversiSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnKonversiSatuan As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnStandardField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnStandardField As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnProductAccount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnProductAccount As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnKontrakPembelian control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnKontrakPembelian As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSupplier As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnZatAktif As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''rfldNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldNamaItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''btnUbahHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUbahHarga As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSubstitusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSubstitusi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblPBF2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPBF2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlLabel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLabel1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLabel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLabel2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLabel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLabel3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLabel4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLabel4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtKodeTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeTherapi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeDtTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeDtTherapi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnTherapi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnDtTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnDtTherapi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblNamaTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaTherapi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNamaDtTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaDtTherapi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeBarang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaBarang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AddNewRow_txtKodeZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtKodeZatAktif As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfv_AddNewRow_txtKodeZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtKodeZatAktif As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''AddNewRow_txtNamaZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtNamaZatAktif As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelZatAktifAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelZatAktifAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''dgZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgZatAktif As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lbtnKodeZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeZatAktif As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AddNewRow_txtKodeIndikasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtKodeIndikasi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfv_AddNewRow_txtKodeIndikasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtKodeIndikasi As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''AddNewRow_txtNamaIndikasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtNamaIndikasi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnAddNewRow1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAddNewRow1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDone1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDone1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelIndikasiAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelIndikasiAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''dgIndikasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgIndikasi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lbtnKodeIndikasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeIndikasi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnCreateItemCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCreateItemCode As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtUserPJ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUserPJ As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
