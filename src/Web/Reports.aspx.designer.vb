Namespace Web
Partial Public Class Reports
    Inherits PageBase
    
    '''<summary>
    '''panel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panel1 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''pd92 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd92 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''chkhanyastock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkhanyastock As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''pd12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd12 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''pd13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd13 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''rbReportType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbReportType As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''rbKasirType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbKasirType As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''pd97 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd97 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''rbStatDin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbStatDin As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''lblKdGudangAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdGudangAwal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblKdGudangAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdGudangAkhir As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblItemMulai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblItemMulai As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblItemSampai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblItemSampai As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblSuppStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSuppStart As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblSuppEnd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSuppEnd As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblGudangAsal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudangAsal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblGudangTujuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudangTujuan As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudang As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblGudangStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudangStart As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblGudangEnd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblGudangEnd As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblInstansiAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblInstansiAwal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblInstansiAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblInstansiAkhir As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''pd22 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd22 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlBulanAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBulanAwal As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlTahunAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTahunAwal As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlBulanAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBulanAkhir As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlTahunAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTahunAkhir As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd20 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd20 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlthn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlthn As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd21 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd21 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlBlnAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBlnAwal As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlBlnAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBlnAkhir As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd94 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd94 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlBln control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBln As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlblnTahun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlblnTahun As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd60 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd60 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlGroupItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGroupItem As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''chkAllGroupItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGroupItem As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''pd60CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd60CR As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlGroupItemCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGroupItemCR As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''chkAllGroupItemCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGroupItemCR As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''pd61 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd61 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlJenisPurchaseOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisPurchaseOrder As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd96 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd96 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlStatusPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlStatusPO As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''chkAllStatusPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllStatusPO As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''pd96CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd96CR As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlStatusPOCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlStatusPOCR As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''chkAllStatusPOCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllStatusPOCR As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''pd23 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd23 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlJenisResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisResep As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd89 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd89 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlTipeTransaksi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTipeTransaksi As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd24 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd24 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlJenisResepApp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisResepApp As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd25 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd25 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlJenisResep2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJenisResep2 As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd26 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd26 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''rbStatusABCType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbStatusABCType As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''pd27 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd27 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlShift control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlShift As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd28 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd28 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''rbReturObatAlkes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbReturObatAlkes As Global.System.Web.UI.WebControls.RadioButtonList
    
    '''<summary>
    '''pd29 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd29 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''lbtnCabangAsal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnCabangAsal As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''txtCabangAsal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCabangAsal As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblCabangAsal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCabangAsal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''rfldCabangAsal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldCabangAsal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbtnCabangTujuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnCabangTujuan As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''txtCabangTujuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCabangTujuan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''lblCabangTujuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCabangTujuan As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''rfldCabangTujuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldCabangTujuan As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''pd88 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd88 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''txtnhari control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtnhari As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''pd30 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd30 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''ddlBulan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlBulan As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''ddlTahun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlTahun As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''pd31 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd31 As Global.System.Web.UI.WebControls.Panel
    
End Class
End Namespace
