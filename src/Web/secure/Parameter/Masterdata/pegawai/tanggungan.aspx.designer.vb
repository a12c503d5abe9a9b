Option Strict On
Option Explicit On

Namespace Web.secure.Parameter.Masterdata.pegawai
Partial Public Class Tanggungan

    '''<summary>
    '''txtNoPegawai control.
    '''</summary>
    Protected WithEvents txtNoPegawai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmPegawai control.
    '''</summary>
    Protected WithEvents txtNmPegawai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGelarDpn control.
    '''</summary>
    Protected WithEvents txtGelarDpn As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtGelarBlkg control.
    '''</summary>
    Protected WithEvents txtGelarBlkg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdGolongan control.
    '''</summary>
    Protected WithEvents txtKdGolongan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmGolongan control.
    '''</summary>
    Protected WithEvents txtNmGolongan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdJabatan control.
    '''</summary>
    Protected WithEvents txtKdJabatan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmJabatan control.
    '''</summary>
    Protected WithEvents txtNmJabatan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdDirektorat control.
    '''</summary>
    Protected WithEvents txtKdDirektorat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmDirektorat control.
    '''</summary>
    Protected WithEvents txtNmDirektorat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdBagian control.
    '''</summary>
    Protected WithEvents txtKdBagian As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmBagian control.
    '''</summary>
    Protected WithEvents txtNmBagian As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKodeKelas control.
    '''</summary>
    Protected WithEvents txtKodeKelas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNamaKelas control.
    '''</summary>
    Protected WithEvents txtNamaKelas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''panelDetilGrid control.
    '''</summary>
    Protected WithEvents panelDetilGrid As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''grdDetil control.
    '''</summary>
    Protected WithEvents grdDetil As Global.System.Web.UI.WebControls.DataGrid
End Class
End Namespace
