' Declares the fields of the code-behind page class ResepRi2, built on PageBase: server controls
' bound WithEvents and per-request working values, plus an explicit empty constructor.
Imports Telerik.Web.UI
Imports DRAVANIX.Common.Helper
Imports DRAVANIX.Medinfras.Common.Helper
Imports DRAVANIX.SystemFrameWork.Helper
Imports DRAVANIX.Medinfras.DataAccessLayer
Imports DRAVANIX.Medinfras.BusinessLogicLayer
Imports DRAVANIX.Medinfras.Common.Services
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.Script.Services
Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
Partial Public Class ResepRi2
    Inherits PageBase

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls' events; assigning a different
    ''' control to one of these fields moves those handlers to it.
    ''' </summary>
    Protected WithEvents lbtnNoResep As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lbtnNoBuktiResep As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoBuktiResep As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtShift As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtJam As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvShift As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rfvTanggal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblNoBuktiRi As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoBuktiRi As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoReg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvNoReg As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ddlJenisPenjualan As Global.System.Web.UI.WebControls.DropDownList

#Region " Class Member Declarations "
    ''' <summary>
    ''' A class-level Dim is Private; like the fields below, it is set up again on every new page
    ''' instance, so no value here carries over from one request to the next by itself.
    ''' </summary>
    Dim MODULE_ID As String = "84008"
    ''' <summary>
    ''' Fields without an initializer start at False, 0 or Nothing on each new page instance.
    ''' </summary>
    Private _post As Boolean
    Private _SellPrice As Double
    Private _markup As Double
    Private _jaminobatrj As Boolean
    Private _jmdiscobatrj As Double
    Private _SellPriceFinal As Double
    Private _selisih As Double
    ''' <summary>
    ''' These two start as String.Empty, so unlike the String fields below they are never Nothing
    ''' before their first assignment.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty
    Private _Cekposting As Boolean
    Private _nobuktiri As String
    Private _kdpnjfm As String
    Dim _fnobuktipnj As Boolean
    Private _tgl As String
    Dim _noreg As String
    Private _noresep As String
    Private _jnfilter As String
#End Region

    ''' <summary>
    ''' An empty parameterless constructor, which behaves like the implicit default one.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
