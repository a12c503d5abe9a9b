Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class reseprd
    Inherits PageBase

    '''<summary>
    '''txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTglReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTglReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvNoReg As Global.System.Web.UI.WebControls.RequiredFieldValidator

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
    '''lbtnkdseks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnkdseks As Global.System.Web.UI.WebControls.Label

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
    '''lblTipeKunjungan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTipeKunjungan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblKdJaminBayar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdJaminBayar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNmJaminBayar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmJaminBayar As Global.System.Web.UI.WebControls.Label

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
    '''ddlJenisResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisResep As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlJenisPenjualan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisPenjualan As Global.System.Web.UI.WebControls.DropDownList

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
    '''ddlJenisPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisPasien As Global.System.Web.UI.WebControls.DropDownList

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
    '''lbtnSubsBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnSubsBarang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''PanelSubsObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSubsObat As Global.System.Web.UI.WebControls.Panel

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
    '''chkDiskon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDiskon As Global.System.Web.UI.WebControls.CheckBox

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

End Class
End Namespace
