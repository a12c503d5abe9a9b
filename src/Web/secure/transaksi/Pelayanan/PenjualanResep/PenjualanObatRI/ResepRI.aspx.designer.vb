Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Public Class resepri
    
    '''<summary>
    '''lbtnNoResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNoResep As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lblNoBuktiResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoBuktiResep As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''txtNoResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtNoBuktiResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBuktiResep As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtShift control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtShift As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtJam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtJam As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvShift control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvShift As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''rfvTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvTanggal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lblNoBuktiRi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoBuktiRi As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''txtNoBuktiRi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBuktiRi As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoReg As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvNoReg As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''ddlJenisPenjualan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisPenjualan As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlJenisPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisPasien As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlLokPemb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokPemb As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''lbtnDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnDokter As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''txtKodeDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeDokter As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblNamaDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaDokter As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvDokter As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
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
    '''rfvGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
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
    '''chkResepTunai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkResepTunai As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''txtCatatanklinis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCatatanklinis As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lbtnNamaPasienInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNamaPasienInfo As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNoRm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoRm As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbtnNamaPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNamaPasien As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblJenisKelamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJenisKelamin As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbtnAlamat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnAlamat As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblTelp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTelp As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbtnTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnTglLahir As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdRuang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdRuang As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNmRuang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmRuang As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdKelas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdKelas As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNmKelas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmKelas As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdJTKelas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdJTKelas As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdCharge control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdCharge As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNmCharge control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmCharge As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNoTT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoTT As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdTipeP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdTipeP As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblNmTipeP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmTipeP As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''pnlInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlInstansi As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''lbtnKodeInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeInstansi As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lblKodePerusahaan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodePerusahaan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblPerusahaan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPerusahaan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvInstansi As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''PanelSubsObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSubsObat As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''lbtnSubsBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnSubsBarang As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''AddNewRow_txtSubsBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtSubsBarang As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfv_AddNewRow_txtSubsBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtSubsBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''PanelROPAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelROPAddNewRow As Global.System.Web.UI.WebControls.Panel
    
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
    '''PanelPilihResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelPilihResep As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''chkR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkR As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''ddlR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlR As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfvResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvResep As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbtnKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeBarang As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''txtCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCounter As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''chkNonStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''chkJamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkJamin As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''chkdiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkdiskon As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''AddNewRow_lbljamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lbljamin As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''rfv_AddNewRow_txtKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''AddNewRow_lblNamaBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblNamaBarang As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_rbtnSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_rbtnSatuan As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''AddNewRow_rbtnKadar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_rbtnKadar As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''AddNewRow_txtJumlahObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtJumlahObat As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cvJumlahObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvJumlahObat As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''AddNewRow_Satuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_Satuan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_Satuan_code control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_Satuan_code As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtJumlahR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtJumlahR As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblErrorJmlR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblErrorJmlR As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_txtJumlahO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtJumlahO As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lbtnKodeKemasanR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeKemasanR As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_ddlKodeKemasanR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_ddlKodeKemasanR As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''AddNewRow_lblNamaKemasanR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblNamaKemasanR As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_lblHargaKemasanR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblHargaKemasanR As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbtnKodeKemasanO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeKemasanO As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_ddlKodeKemasanO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_ddlKodeKemasanO As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''AddNewRow_lblNamaKemasanO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblNamaKemasanO As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_lblHargaKemasanO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblHargaKemasanO As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_Hasil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_Hasil As Global.System.Web.UI.WebControls.TextBox
    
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
    '''AddNewRow_TglExpired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_TglExpired As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtDiskon As Global.System.Web.UI.WebControls.TextBox
    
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
    '''AddNewRow_txtHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtHarga As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtSelisih control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtSelisih As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_chkCito control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_chkCito As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''cvHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvHarga As Global.System.Web.UI.WebControls.CompareValidator
    
    '''<summary>
    '''AddNewRow_txtTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtTotal As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_ddlUangR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_ddlUangR As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''AddNewRow_lblUangR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblUangR As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbtnAturanPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnAturanPakai As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''AddNewRow_txtAturanPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtAturanPakai As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_lblAturanPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_lblAturanPakai As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfvAturanPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvAturanPakai As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''AddNewRow_txtQtyDitagih control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtQtyDitagih As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblKadar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKadar As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdSatuan As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblSatuanKc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSatuanKc As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblPotong control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPotong As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblJudulTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJudulTotal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLabel As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblTotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblTotalSelisih control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotalSelisih As Global.System.Web.UI.WebControls.TextBox
    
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
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    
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
    '''PrintCetakNotaResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PrintCetakNotaResep As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar
    
    '''<summary>
    '''gridResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridResep As Global.System.Web.UI.WebControls.DataGrid
    
    '''<summary>
    '''txtRecCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRecCount As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''AddNewRow_txtHpr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtHpr As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtHargaDsr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtHargaDsr As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtMarkUp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtMarkUp As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''AddNewRow_txtCoverage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtCoverage As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtHdDiskonPc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHdDiskonPc As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtHdDiskonRp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHdDiskonRp As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''pnlposting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlposting As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''pnlUangR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlUangR As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''pnlJmlKemasR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlJmlKemasR As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''pnlJmlKemasO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlJmlKemasO As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''btnUnposting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUnposting As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnBayar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBayar As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnReCalculate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnReCalculate As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''txtAlergiPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAlergiPasien As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtStatusPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStatusPasien As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtResepPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtResepPasien As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''ddlTipePenjualanResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTipePenjualanResep As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''txtNoJO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoJO As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtKdLayan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdLayan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtNoBuktiMD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBuktiMD As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''ddlPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlPMedis As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pnlPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPMedis As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''AddNewRow_txtAturanPakaiLain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtAturanPakaiLain As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''chkObatDalam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkObatDalam As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''btnObatDalamLuar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnObatDalamLuar As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnCetakSalinanResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCetakSalinanResep As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnCetakResepDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCetakResepDokter As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''PatientBanner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PatientBanner As Global.DRAVANIX.PatientBanner
    
    '''<summary>
    '''lblJudulTotalSelisih control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJudulTotalSelisih As Global.System.Web.UI.WebControls.Label
    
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
    
    '''<summary>
    '''rdbEtiket control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rdbEtiket As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''btnRightPanelPrintEtiket control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRightPanelPrintEtiket As Global.System.Web.UI.WebControls.ImageButton
End Class
End Namespace
