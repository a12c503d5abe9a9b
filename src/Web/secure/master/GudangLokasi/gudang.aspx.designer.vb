Option Strict On
Option Explicit On


Namespace Web.secure.master.GudangLokasi
Partial Public Class gudang

    '''<summary>
    '''txtKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKode As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtNamaGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvNama control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvNama As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtAlamat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAlamat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Textbox2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Textbox2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''chkDiscontinue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDiscontinue As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtTelepon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTelepon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeAccount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeAccount As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtAmmGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAmmGudang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''gridLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridLokasi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lbtnKodeGudang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeGudang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Lokasi_AddNewRow_txtNamaLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_txtNamaLokasi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvLokasi_AddNewRow_txtNamaLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvLokasi_AddNewRow_txtNamaLokasi As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Lokasi_AddNewRow_txtLeadtime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_txtLeadtime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lokasi_AddNewRow_txtLeadtimeMax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_txtLeadtimeMax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lokasi_AddNewRow_txtTglMulai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_txtTglMulai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lokasi_AddNewRow_ddlStatusLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_ddlStatusLokasi As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Lokasi_AddNewRow_chkKonsinyasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_chkKonsinyasi As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Lokasi_AddNewRow_chkTemporari control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_chkTemporari As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Lokasi_AddNewRow_chkDiscontinue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_chkDiscontinue As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Lokasi_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Lokasi_AddNewRow_txtKodeLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_AddNewRow_txtKodeLokasi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvLokasi_AddNewRow_txtKodeLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvLokasi_AddNewRow_txtKodeLokasi As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Lokasi_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lokasi_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelLokasiAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelLokasiAddNewRow As Global.System.Web.UI.WebControls.Panel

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
End Class
End Namespace
