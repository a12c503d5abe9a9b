Imports System.Data.SqlTypes

Namespace Web
Public Class InfoKeteranganPermintaan
    Inherits PageBase

#Region "Private Method"
    Private _nopermintaan As String
#End Region

#Region " Web Form Designer Generated Code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Page_Init and Page_Load"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack Then Exit Sub
        '=============================
        Dim status As Boolean = ReadQueryString()
        '=============================
        txtKeterangan.Text = String.Empty
        txtNoPermintaan.Text = Trim(_nopermintaan)

        ' The note is looked up only when a request number was passed.
        If status Then _Open()

        Me.DataBind()
    End Sub

    Private Function ReadQueryString() As Boolean
        _nopermintaan = Request.QueryString("nominta")

        ' Len(Trim(Nothing)) is 0, so a missing parameter returns False just like an empty one.
        Return Len(Trim(_nopermintaan)) > 0
    End Function

    Private Sub _Open()
        Dim oPermintaanHD As New DRAVANIX.BussinessRules.PermintaanBarangHD
        With oPermintaanHD
            .nominta = New SqlString(txtNoPermintaan.Text.Trim)
            ' Keterangan is read only when SelectOne returned a row. Otherwise the note stays
            ' empty.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtKeterangan.Text = .Keterangan.Value.Trim
            Else
                txtKeterangan.Text = String.Empty
            End If
        End With
        oPermintaanHD.Dispose()
        oPermintaanHD = Nothing
    End Sub

#End Region

End Class
End Namespace
