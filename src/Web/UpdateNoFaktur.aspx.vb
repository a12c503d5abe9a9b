' An ASP.NET page for changing the invoice number stored on a goods-receipt record. On the first
' request it hides most toolbar buttons and fills the text boxes from the query string. A Save
' click then checks the receipt number and passes the receipt and invoice numbers to
' PenerimaanHD.UpdateFaktur.
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Namespace Web
Public Class UpdateNoFaktur
    Inherits PageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        InitializeComponent()
        '
    End Sub
    Private _NoTransaksi As String
#Region "Methods Event"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Query-string values are copied only on the first request, so on postback the boxes keep
        ' what the user typed and those edits reach Save.
        If Not IsPostBack Then
            setToolbarVisibleButton()
            ReadQueryString()
            setToolbarVisibleButton()
            DataBind()
        Else
        End If
    End Sub
    Private Sub txtKodeInstansi_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' A missing key leaves its box empty; without "bpb", Validasi later returns False and no
    ''' update runs.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        txtNoBPB.Text = Request.QueryString("bpb")
        txtKdSupplier.Text = Request.QueryString("kds")
        txtNmSupplier.Text = Request.QueryString("nms")
        txtNoFaktur.Text = Request.QueryString("nof")
    End Function
#End Region

#Region "Methods Property"
    Protected WithEvents CSSToolbar As CSSToolbar
    Protected WithEvents rfvInstansi As RequiredFieldValidator
#End Region

#Region "Method Custom"

    ''' <summary>
    ''' Only the receipt number is required; a value such as "  " trims to empty and fails, while an
    ''' empty invoice number passes.
    ''' </summary>
    Private Function Validasi() As Boolean
        Dim _result As Boolean = True

        If txtNoBPB.Text.Trim = String.Empty Then _result = False

        Return _result
    End Function

    Public Function UpdateFaktur() As Boolean
        If Not Validasi() = True Then Return False

        ' Both trimmed values are set on the new object before its UpdateFaktur call, so the call
        ' sees them.
        Dim oPenerimaanHD = New PenerimaanHD
        With oPenerimaanHD
            .Noterima = New SqlString(txtNoBPB.Text.Trim)
            .Nokirim = New SqlString(txtNoFaktur.Text.Trim)
            Return .UpdateFaktur()
        End With
    End Function

    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidNew) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub

    Private Sub CSSToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        ' Only Save is handled; any other toolbar item does nothing here.
        Select Case e
            Case CSSToolbarItem.tidSave
                UpdateFaktur()
        End Select
    End Sub

#End Region
End Class
End Namespace
