Option Strict On
Option Explicit On


Namespace Web.Secure.Transaksi.Pelayanan.PenjualanResep
Partial Public Class WorkList

    '''<summary>
    '''pnl_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''calTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTanggal As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''ddlPnjMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlPnjMedis As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlAsalPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlAsalPasien As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''gridInformasiPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridInformasiPasien As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtTotalPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalSudahDilayani control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalSudahDilayani As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalBelumDilayani control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalBelumDilayani As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtnRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefresh As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnAppointmentPasienLangsung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAppointmentPasienLangsung As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnresepbebas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnresepbebas As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlEditWorkList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlEditWorkList As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Edit_txtNoJO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNoJO As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNoReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtTglOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtTglOrder As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_ddlAsalPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_ddlAsalPasien As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Edit_txtKdUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtKdUnit As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNmUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNmUnit As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtKdPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtKdPMedis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNmPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNmPMedis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNoRM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNoRM As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNmPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNmPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtMargaPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtMargaPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_ddlJenisKelamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_ddlJenisKelamin As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Edit_calTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_calTglLahir As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''Edit_txtTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtTglLahir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtUmurTahun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtUmurTahun As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtUmurBulan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtUmurBulan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtUmurHari control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtUmurHari As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNoTelpon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNoTelpon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtNoHP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtNoHP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Edit_txtCatatanKlinis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtCatatanKlinis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pnlTglRencanaRealisasiRI control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlTglRencanaRealisasiRI As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Edit_calTglRencanaRealisasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_calTglRencanaRealisasi As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''Edit_txtJamRencana control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_txtJamRencana As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''ddlLokasiPelayanan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiPelayanan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''gridDetailOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridDetailOrder As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Edit_btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Edit_btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Edit_btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''txtJamRencana control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtJamRencana As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''pnlEditWorkListAppointment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlEditWorkListAppointment As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnSaveApp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSaveApp As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lbtnNomorRekamMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNomorRekamMedis As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNoJO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoJO As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTglOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTglOrder As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlAsalPasienApp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlAsalPasienApp As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtKdUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdUnit As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNmUnit As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdPMedis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmPMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNmPMedis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoRM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoRM As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNmPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMargaPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMargaPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlJenisKelamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisKelamin As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtCatatanKlinis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCatatanKlinis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''calTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTglLahir As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''txtTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTglLahir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvAddNewRowPelayanan_JamRencana control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvAddNewRowPelayanan_JamRencana As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''rfvAddNewRowPelayanan_NoRM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvAddNewRowPelayanan_NoRM As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''txtNoTelpon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoTelpon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoHP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoHP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUmurTahun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUmurTahun As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUmurBulan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUmurBulan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUmurHari control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUmurHari As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rdbDaftarPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rdbDaftarPasien As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''pnl_Order control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_Order As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_Registrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_Registrasi As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_Registrasi_Tanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_Registrasi_Tanggal As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''calTglRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTglRegistrasi As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''ddlAsalPasienRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlAsalPasienRegistrasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pnl_ServiceUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_ServiceUnit As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlServiceUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlServiceUnit As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''gridRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridRegistrasi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtTotalPasienRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalPasienRegistrasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnRefreshRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefreshRegistrasi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnListTransaksi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnListTransaksi As Global.System.Web.UI.WebControls.LinkButton
End Class
End Namespace
