Partial Public MustInherit Class PatientBanner

    '''<summary>
    '''pnlTriage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlTriage As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''imgPatient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgPatient As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''lblNamaPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaPasien As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblRegistrationNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRegistrationNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNoJobOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoJobOrder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaPenunjangMedis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaPenunjangMedis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaDokter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaDokter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNoRM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoRM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTglLahir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTglLahir As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTglRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTglRegistrasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblJamRegistrasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJamRegistrasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblSMF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSMF As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblAlergi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlergi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblUmurTahun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUmurTahun As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblUmurBulan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUmurBulan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblUmurHari control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUmurHari As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPengirim control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPengirim As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlInfoKelasRawat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlInfoKelasRawat As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblNamaKelas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaKelas As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaKelasCharge control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaKelasCharge As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlInfoUnitNonInpatient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlInfoUnitNonInpatient As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblNamaUnit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaUnit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCatatan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCatatan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblJenisKelamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJenisKelamin As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPenjamin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPenjamin As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlInfoRuangRawat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlInfoRuangRawat As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblNamaRuang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaRuang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNoTT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoTT As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHariRawat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHariRawat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlJenisKunjungan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlJenisKunjungan As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblJenisKunjungan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblJenisKunjungan As Global.System.Web.UI.WebControls.Label
End Class
