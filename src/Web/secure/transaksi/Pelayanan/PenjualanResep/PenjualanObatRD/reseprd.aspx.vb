' Declares a partial ASP.NET page class derived from PageBase, together with its server controls
' and private state fields. Its only behaviour is an empty constructor. Because a new page
' instance is created for each request, these fields begin at their initial values on every
' request unless they are restored.
Imports Telerik.Web.UI
Imports Telerik.Web.UI.GridColumnEditorBase

Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.Medinfras.Web.Common.Helper
Imports DRAVANIX.Medinfras.Web.Common.Data

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class reseprd
    Inherits PageBase

    ''' <summary>
    ''' Declaring the controls WithEvents lets event handlers in this partial class bind to them
    ''' with Handles clauses.
    ''' </summary>
    Protected WithEvents lbtnNoResep As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtShift As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtJam As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvShift As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rfvTanggal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblNoReg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtCatatanklinis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoBuktiRD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoBuktiMD As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlPMedis As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlPMedis As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnCetakResepDokter As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddNewRow_txtAturanPakaiLain As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkObatDalam As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnObatDalamLuar As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PatientBanner As PatientBanner
    Protected WithEvents pnlTxtResep As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTxtCatatanKlinis As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnRightPanelPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtJmlLabel As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnRightPanelPrintEtiket As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents rdbEtiket As Global.System.Web.UI.WebControls.RadioButtonList


    ''' <summary>
    ''' This is an instance field rather than a Const, so it can be reassigned at run time and
    ''' starts as "84001" for each page instance.
    ''' </summary>
    Private MODULE_ID As String = "84001"


#Region " Class Member Declarations "
    ''' <summary>
    ''' A Boolean field is False until it is assigned.
    ''' </summary>
    Private _post As Boolean
    ''' <summary>
    ''' These string fields start as String.Empty rather than Nothing, so comparing or concatenating
    ''' them works before they are assigned.
    ''' </summary>
    Private _nobukti As String = String.Empty
    Private _noresep As String = String.Empty
    Private _noreg As String = String.Empty
    Private _tglReg As String = String.Empty
    Private _kddokter As String = String.Empty
    ''' <summary>
    ''' The Double fields start at 0 until they are assigned.
    ''' </summary>
    Private _SellPrice As Double
    Private _markup As Double
    Private _jaminobatrj As Boolean
    Private _jmdiscobatrj As Double
    Private _SellPriceFinal As Double
    Private _Selisih As Double
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty
    Private _nojo As String = String.Empty
    Private _kdlayan As String = String.Empty

#End Region

    ''' <summary>
    ''' The field initialisers above still run, after the implicit base constructor call and before
    ''' this empty body.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
