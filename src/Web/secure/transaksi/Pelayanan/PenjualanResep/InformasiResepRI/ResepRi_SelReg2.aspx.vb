' Lets the user choose how inpatient prescriptions are looked up (by date, registration number,
' prescription number or all) and passes that choice on to ResepRi2.aspx in the query string. On
' the first request, Page_Load selects the date mode and today's date. Typing a registration
' number posts back, and the patient's name is shown next to it. btnOk checks that the chosen mode
' has its number and then redirects. PageBase sends visitors who are not logged on to the login
' page before any of this runs.
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports System.Web.UI.WebControls

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
Public Class ResepRi_SelReg2
    Inherits PageBase
    Private MODULE_ID As String = "84008"
#Region "property"
    Protected WithEvents rbtnTgl As System.Web.UI.WebControls.RadioButton
    Protected WithEvents calTanggal As calendarModule2
    Protected WithEvents rbtnReg As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtNoReg As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNama As System.Web.UI.WebControls.Label
    Protected WithEvents rbtnRsp As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtNoResep As System.Web.UI.WebControls.TextBox
    Protected WithEvents rbtnAll As System.Web.UI.WebControls.RadioButton
    Protected WithEvents btnOk As System.Web.UI.WebControls.Button

#End Region

#Region "Component Designer "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub



    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "load"


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only on the first request: later postbacks keep what the user chose and typed.
        If Not Page.IsPostBack Then
            rbtnTgl.Checked = True
            rbtnReg.Checked = False
            rbtnAll.Checked = False
            ' The calendar setter writes the date as dd-MM-yyyy, so the time of day is dropped.
            calTanggal.selectedDate = DateTime.Now
            txtNoReg.Text = String.Empty
            lblNama.Text = String.Empty

        End If

    End Sub

#End Region

#Region "procedure"

    Private Sub _OpenRegistrasiRI()
        Dim objResep As New BussinessRules.resepri
        With objResep
            .NoReg = Trim(txtNoReg.Text)
            ' Nama and Marga are read from objResep only after this lookup returns at least one
            ' row.
            If .GetPatientRIDataByNoregAll(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                lblNama.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value)

            Else
                ' Thrown out of the TextChanged handler, so an unknown number ends the postback
                ' with this error instead of showing a message.
                Throw New Exception("Nomor Registrasi yang diisi tidak ada.")
            End If
        End With
        objResep.Dispose()
        objResep = Nothing

    End Sub
#End Region

#Region "Handles"

    Private Sub txtNoReg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoReg.TextChanged
        _OpenRegistrasiRI()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim tmpJenisOk, tmpNoReg, tmpNoRsp, tmpTgl As String
        ' The first checked button wins, in this order: date, registration, prescription, then
        ' all.
        If rbtnTgl.Checked Then
            tmpJenisOk = "tgl"
        ElseIf rbtnReg.Checked Then
            tmpJenisOk = "reg"
            If txtNoReg.Text.Trim.Length = 0 Then
                CommonFunction.MsgBox(Me, "No. Registrasi Belum diisi, proses tidak bisa dilanjutkan")
                Exit Sub
            End If
        ElseIf rbtnRsp.Checked Then
            tmpJenisOk = "rsp"
            If txtNoResep.Text.Trim.Length = 0 Then
                CommonFunction.MsgBox(Me, "No. Resep Belum diisi, proses tidak bisa dilanjutkan")
                Exit Sub
            End If
        Else
            tmpJenisOk = "all"
        End If

        ' The date is sent whatever the mode, in the same dd-MM-yyyy form the calendar uses.
        tmpTgl = Format(calTanggal.selectedDate, "dd-MM-yyyy")
        tmpNoReg = txtNoReg.Text.Trim
        tmpNoRsp = txtNoResep.Text.Trim
        ' All four values always go in the query string: reg and rsp may be empty, and jf tells
        ' ResepRi2.aspx which one applies.
        Response.Redirect(UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/InformasiResepRI/ResepRi2.aspx?reg=" & tmpNoReg & "&tgl=" & tmpTgl & "&rsp=" & tmpNoRsp & "&jf=" & tmpJenisOk)

    End Sub

#End Region

End Class
End Namespace
