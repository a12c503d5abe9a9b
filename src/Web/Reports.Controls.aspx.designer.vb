Option Strict On
Option Explicit On


Namespace Web
Partial Public Class Reports
    Inherits PageBase

    '''<summary>
    '''lbtnCabang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnCabang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtCabang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCabang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCabang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCabang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''rfldCabang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldCabang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''pd32 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd32 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''rbReportType2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbReportType2 As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''pd33 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd33 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlGudangId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGudangId As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasiIdAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiIdAwal As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasiIdAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiIdAkhir As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pd33a control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd33a As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''chkAllLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllLokasi As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd95 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd95 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlGudangIdSatu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGudangIdSatu As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasiIdAwalSatu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiIdAwalSatu As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllLokasi2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllLokasi2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd14 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlKdGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKdGudang As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllGudang1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGudang1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkAllLokasi1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllLokasi1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd14CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd14CR As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlKdGudangCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKdGudangCR As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasiCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiCR As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllGudang1CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGudang1CR As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkAllLokasi1CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllLokasi1CR As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pdGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pdGudang As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlKdGudangAwal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKdGudangAwal As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlKdGudangAkhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKdGudangAkhir As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pdGudangSingle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pdGudangSingle As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlGudangSingle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGudangSingle As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGudang As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pdGudangSingleCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pdGudangSingleCR As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlGudangSingleCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlGudangSingleCR As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllGudangCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllGudangCR As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd34 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd34 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlJnsDistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJnsDistribusi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pd34CR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd34CR As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ddlJnsDistribusiCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlJnsDistribusiCR As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pd98 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd98 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbtngroupitemawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtngroupitemawal As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtgroupitemawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtgroupitemawal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfldgroupitemawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldgroupitemawal As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblgroupitemawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblgroupitemawal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtngroupitemakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtngroupitemakhir As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtgroupitemakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtgroupitemakhir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfldgroupitemakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldgroupitemakhir As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblgroupitemakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblgroupitemakhir As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pd99 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd99 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbtndataunitbagianawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtndataunitbagianawal As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtdataunitbagianawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtdataunitbagianawal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbtndataunitbagianakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtndataunitbagianakhir As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtdataunitbagianakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtdataunitbagianakhir As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rflddataunitbagianawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rflddataunitbagianawal As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''rflddataunitbagianakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rflddataunitbagianakhir As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lbldataunitbagianawal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbldataunitbagianawal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbldataunitbagianakhir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbldataunitbagianakhir As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkSuppAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkSuppAll As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd4a control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd4a As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pd4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtKdItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNmItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lnkKdItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkKdItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''rfldKdItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfldKdItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''chkAllItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllItem As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pd4aCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pd4aCR As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtKdItemCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdItemCR As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNmItemCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNmItemCR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lnkKdItemCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkKdItemCR As Global.System.Web.UI.WebControls.LinkButton

End Class
End Namespace
