Option Strict On
Option Explicit On


Namespace Web.Secure.Master
Partial Public Class AnggotaInstansi

    '''<summary>
    '''lbtnNoAnggotaInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnNoAnggotaInstansi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtNoAnggotaInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoAnggotaInstansi As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''txtNoMembership control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoMembership As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNamaAnggota control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaAnggota As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAktif As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''txtTglBerlaku control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTglBerlaku As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoAnggotaParent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoAnggotaParent As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''lblnmAnggotaparent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblnmAnggotaparent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtnorm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtnorm As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''lblnmpasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblnmpasien As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnkdinstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnkdinstansi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtkdinstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtkdinstansi As Global.eWorld.UI.MaskedTextBox

    '''<summary>
    '''lblnminstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblnminstansi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlStatusHubungan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlStatusHubungan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKeterangan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''grdAnggotaInstansi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdAnggotaInstansi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''grdAnggotaInstansiTerkait control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdAnggotaInstansiTerkait As Global.System.Web.UI.WebControls.DataGrid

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
