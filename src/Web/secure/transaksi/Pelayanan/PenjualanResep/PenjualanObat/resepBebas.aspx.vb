' Declares the server controls and per-request working fields of the resepBebas Web Forms page,
' which inherits its common page behaviour from PageBase. Because the class is Partial, these
' declarations merge at compile time with every other Partial declaration of resepBebas in the
' same namespace into one class. Option Strict and Option Explicit force explicit conversions and
' declared variables in this file, so control values read as String must be converted before any
' numeric use.
Option Strict On
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.IO.Stream

Imports Telerik.Web.UI
Imports Telerik.Web.UI.GridExcelBuilder

Imports eCurve.business.clinic
Imports DRAVANIX.Medinfras.Business.Common
Imports DRAVANIX.Medinfras.Business.Trsales

Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Modules.Default
Imports DRAVANIX.Medinfras.Web.Reporting
Imports DRAVANIX.Medinfras.Web.Common.Modules.Pharmacy

Imports DRAVANIX.Medinfras.Web.Common.Instance
Imports DRAVANIX.Medinfras.Web.Common.Web.Pharmacy
Imports DRAVANIX.Medinfras.Web.Common.Pharmacy

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat

Partial Public Class resepBebas
    Inherits PageBase

    ''' <summary>
    ''' Web Forms assigns each Protected field whose name matches a control ID in the page markup,
    ''' so renaming any of these fields requires renaming that ID too. WithEvents lets handler
    ''' methods attach to the control's events with Handles clauses.
    ''' </summary>
    Protected WithEvents lbtnNoResep As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtShift As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtJam As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvShift As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents rfvTanggal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents chkObatBebas As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkDiskon As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlResep As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtNama As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvNama As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtAlamat As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlKdSeks As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTglLahir As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvTglLahir As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtUmurTahun As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUmurBulan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUmurHari As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlJenisResep As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlJenisPenjualan As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lbtnDokter As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtKodeDokter As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This field is typed as TextBox despite its prefix, so code must use TextBox members, and the
    ''' matching markup element must remain a TextBox for the assignment to succeed.
    ''' </summary>
    Protected WithEvents lblNamaDokter As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvDokter As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtDokterLuar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlInstansi As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlKaryawan As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbtnKodeInstansi As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtKodeInstansi As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Like lblNamaDokter, this is a TextBox, not a Label, and is bound by the same ID-matching
    ''' rule.
    ''' </summary>
    Protected WithEvents lblNamaInstansi As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvInstansi As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbtnKodeGudang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ddlJenisPasien As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlHubungan As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlJenisDiskon As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlLokPemb As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtKeterangan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbtnSubsBarang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents PanelSubsObat As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents AddNewRow_txtSubsBarang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_AddNewRow_txtSubsBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents PanelROPAddNewRow As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents rfvLokasi As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents PanelPilihResep As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents chkR As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents ddlR As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents rfvResep As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lbtnKodeBarang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtCounter As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkJamin As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents AddNewRow_lbljamin As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rfv_AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents AddNewRow_lblNamaBarang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AddNewRow_rbtnSatuan As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents AddNewRow_rbtnKadar As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents AddNewRow_txtJumlahObat As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A CompareValidator only blocks server-side processing when the code checks Page.IsValid or
    ''' the posting control has CausesValidation enabled.
    ''' </summary>
    Protected WithEvents cvJumlahObat As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents AddNewRow_Satuan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AddNewRow_Satuan_code As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AddNewRow_txtJumlahR As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblErrorJmlR As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AddNewRow_txtJumlahO As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNIP As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipePenjualanResep As Global.System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' This is an instance field, not a Const or Shared member, so each request's page instance
    ''' gets its own copy initialised to this string. Code may reassign it without affecting other
    ''' requests.
    ''' </summary>
    Private MODULE_ID As String = "84005"

    Protected WithEvents lbtnNoRM As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The field's type comes from the eWorld.UI assembly rather than System.Web, so that assembly
    ''' must stay referenced for the page to compile.
    ''' </summary>
    Protected WithEvents txtNoRM As Global.eWorld.UI.MaskedTextBox
    Protected WithEvents btnCetakNotaEtiquette As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PrintCetakNotaResepdanEtiquette As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnCetakSalinanResep As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddNewRow_txtAturanPakaiLain As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkObatDalam As Global.System.Web.UI.WebControls.CheckBox

    ''' <summary>
    ''' ASP.NET creates a new page instance for every request, including postbacks, so these fields
    ''' reset on each round trip. A value needed across postbacks must be kept in ViewState, Session
    ''' or a control.
    ''' </summary>
    Private _post As Boolean
    Private _kddokter As String
    ''' <summary>
    ''' The Double fields start at 0 and the Boolean fields start at False until code in the request
    ''' assigns them.
    ''' </summary>
    Private _SellPrice As Double
    Private _markup As Double
    Private _jaminobatri As Boolean
    Private _jmdiscobatri As Double
    Private _SellPriceFinal As Double
    Private _selisih As Double
    ''' <summary>
    ''' These two start as String.Empty, while _kddokter starts as Nothing. VB's = treats Nothing
    ''' and "" as equal for strings, but calling a member such as Length on _kddokter before it is
    ''' assigned throws NullReferenceException.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty

    ''' <summary>
    ''' An ImageButton raises Click with ImageClickEventArgs, so any handler for it needs that
    ''' argument type rather than plain EventArgs.
    ''' </summary>
    Protected WithEvents btnRightPanelPrint As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' A RadioButtonList reports its choice through SelectedValue or SelectedIndex. If no item is
    ''' selected and none is marked Selected in markup, SelectedValue is an empty string.
    ''' </summary>
    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtJmlLabel As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This button has its own Click event, separate from btnRightPanelPrint, and is paired by name
    ''' with rdbEtiket rather than rdbCetakan.
    ''' </summary>
    Protected WithEvents btnRightPanelPrintEtiket As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents rdbEtiket As Global.System.Web.UI.WebControls.RadioButtonList

    ''' <summary>
    ''' The page framework instantiates the compiled page class through a public parameterless
    ''' constructor, which chains here and then into PageBase's parameterless constructor. Adding
    ''' required parameters would prevent the page from being created.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
