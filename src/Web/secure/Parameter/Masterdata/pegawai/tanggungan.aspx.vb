' Shows one employee's header details and a grid of that employee's dependants, keyed by the
' employee number passed in the "np" query string. On the first request Page_Load reads the
' number, clears the header textboxes and, when a number is present, fills them through _open.
' Every step reads the number back from txtNoPegawai, so that textbox is the state the methods
' share. When a number is given, the grid is bound once inside _open and then again at the end of
' Page_Load.
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlTypes
Namespace Web.secure.Parameter.Masterdata.pegawai
Partial Public Class Tanggungan
    Inherits PageBase

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
#End Region

#Region "Custom Function"
    ''' <summary>
    ''' Set by readquerystring and copied into txtNoPegawai by Page_Load. It only holds a value for
    ''' the current request.
    ''' </summary>
    Dim nopeg As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Private Function readquerystring() As Boolean

        ' baca no pegawai dari url query string
        ' untuk view detil tanggungan dari data pegawai tertentu

        nopeg = Request.QueryString("np")
        ' In VB, Trim and Len treat Nothing as an empty string. A missing "np" key or a value of
        ' only spaces therefore both return False.
        Return Len(Trim(nopeg)) > 0
    End Function

    ''' <summary>
    ''' Blanks every header textbox. Page_Load calls it before _open, so no value from a previous
    ''' render remains when the employee is not found or no number is given.
    ''' </summary>
    Private Sub preparescreen()
        txtNoPegawai.Text = String.Empty
        txtNmPegawai.Text = String.Empty
        txtGelarDpn.Text = String.Empty
        txtGelarBlkg.Text = String.Empty
        txtKdGolongan.Text = String.Empty
        txtNmGolongan.Text = String.Empty
        txtKdJabatan.Text = String.Empty
        txtNmJabatan.Text = String.Empty
        txtKdDirektorat.Text = String.Empty
        txtNmDirektorat.Text = String.Empty
        txtKdBagian.Text = String.Empty
        txtNmBagian.Text = String.Empty
        txtKodeKelas.Text = String.Empty
        txtNamaKelas.Text = String.Empty
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then

            ' The result is kept because preparescreen runs next, before the branch that uses it.
            Dim ok As Boolean = readquerystring()

            preparescreen()
            If ok Then
                ' dapat pegawai nomor
                ' lakukan default view record

                txtNoPegawai.Text = nopeg
                _open()
            Else
            End If
            ' This also runs when no number was supplied, so SelectbyNopeg is then called with an
            ' empty NoPegawai.
            UpdateViewDetilDatagrid()
        End If

    End Sub

    ''' <summary>
    ''' Binds grdDetil to the dependant rows that SelectbyNopeg returns for the number currently in
    ''' txtNoPegawai. The business object is disposed after the grid has been bound.
    ''' </summary>
    Private Sub UpdateViewDetilDatagrid()

        Dim oTable As DataTable
        Dim oClass As New BussinessRules.Tanggungan

        With oClass
            .NoPegawai = txtNoPegawai.Text.Trim
            oTable = .SelectbyNopeg()
        End With
        grdDetil.DataSource = oTable.DefaultView
        grdDetil.DataBind()
        oClass.Dispose()
        oClass = Nothing
    End Sub

    Private Sub _open()

        ' buka record untuk nomor pegawai

        Dim oClass As BussinessRules.pegawai

        ' Without an employee number there is nothing to look up, so the header stays blank and
        ' the grid is not refreshed here.
        If Not Len(txtNoPegawai.Text.Trim) > 0 Then Exit Sub   ' guard expression

        oClass = New BussinessRules.pegawai
        With oClass
            .Nopegawai = txtNoPegawai.Text.Trim
            ' Header fields are copied only when SelectforHeader returns at least one row.
            ' Otherwise the textboxes keep the blanks left by preparescreen.
            If .SelectforHeader.Rows.Count > 0 Then
                ' tampil data pegawai (header info)

                txtNmPegawai.Text = .NamaPegawai.Value.Trim
                txtGelarDpn.Text = .Gelardepan.Value.Trim
                txtGelarBlkg.Text = .Gelarbelakang.Value.Trim

                txtKdGolongan.Text = .Kdgolongan.Value.Trim
                txtNmGolongan.Text = .NmGolongan.Value.Trim

                txtKdJabatan.Text = .Kdjabatan.Value.Trim
                txtNmJabatan.Text = .NmJabatan.Value.Trim

                txtKdDirektorat.Text = .Kddirektorat.Value.Trim
                txtNmDirektorat.Text = .NmDirektorat.Value.Trim

                txtKdBagian.Text = .Kdbagian.Value.Trim
                txtNmBagian.Text = .NmBagian.Value.Trim

                txtKodeKelas.Text = .Kdkelas.Value.Trim
                txtNamaKelas.Text = .NmKelas.Value.Trim

            End If

        End With
        oClass = Nothing

        ' Refreshes the dependant grid for the same number that was just used for the header.
        UpdateViewDetilDatagrid()


    End Sub

End Class
End Namespace
