Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Farmasi.Informasi.InformasiItem
Partial Public Class InformasiItem

    '''<summary>
    '''gridInformasiItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridInformasiItem As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtKdGudangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdGudangA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdGudangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdGudangB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdBarangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdBarangA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdBarangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdBarangB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeTherapi As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeZatAktif As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNamaZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaZatAktif As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ddlLokasiA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiA As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlLokasiB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlLokasiB As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbtnGudangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnGudangA As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnGudangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnGudangB As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnBarangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnBarangA As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnBarangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnBarangB As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnTherapi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnKodeZatAktif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeZatAktif As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnQuery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblKdGudangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdGudangA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKdGudangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdGudangB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKdBarangA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdBarangA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKdBarangB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKdBarangB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNamaTherapi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaTherapi As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
