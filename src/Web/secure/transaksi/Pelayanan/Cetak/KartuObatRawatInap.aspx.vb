' Prints an inpatient medication card for one prescription by building a VBScript block that the
' browser runs against a COM printing object. The user first enters a registration number, and its
' TextChanged handler fills the patient, room, class, payer and doctor labels. The user then picks
' a prescription, and the print button reloads those records on the server, lays out the card in
' fixed-width text columns and registers the script with the response. A row counter and a page
' counter stored on the registration persist between prints, so a later print continues the same
' card. A new page header is started whenever the counter is zero or has reached the configured
' maximum. Patient, hospital and item text is passed through VbsText before it goes into the
' script's string literals.
#Region "Custom Imports"

Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.SystemFramework
Imports DRAVANIX.BussinessRules

Imports System.Text

#End Region

Namespace Web.secure.transaksi.Pelayanan.Cetak
''' <summary>
''' Page class whose state lives only in its labels and text boxes; the print handler does not read
''' the labels but reloads everything from the registration and prescription numbers typed in the
''' boxes.
''' </summary>
Public Class KartuObatRawatInap
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    Protected WithEvents lbtnNoResep As System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtNoResep As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbtnNoRegistrasi As System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtNoRegistrasi As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbtnNamaPasienInfo As System.Web.UI.WebControls.Label
    Protected WithEvents lblNoRm As System.Web.UI.WebControls.Label
    Protected WithEvents lbtnNamaPasien As System.Web.UI.WebControls.Label
    Protected WithEvents lblJenisKelamin As System.Web.UI.WebControls.Label
    Protected WithEvents lbtnAlamat As System.Web.UI.WebControls.Label
    Protected WithEvents lblTelp As System.Web.UI.WebControls.Label
    Protected WithEvents lbtnTglLahir As System.Web.UI.WebControls.Label
    Protected WithEvents lblKdRuang As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmRuang As System.Web.UI.WebControls.Label
    Protected WithEvents lblKdKelas As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmKelas As System.Web.UI.WebControls.Label
    Protected WithEvents lblKdJTKelas As System.Web.UI.WebControls.Label
    Protected WithEvents lblKdCharge As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmCharge As System.Web.UI.WebControls.Label
    Protected WithEvents lblNoTT As System.Web.UI.WebControls.Label
    Protected WithEvents lblKdTipeP As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmTipeP As System.Web.UI.WebControls.Label
    Protected WithEvents lblKodePerusahaan As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmPerusahaan As System.Web.UI.WebControls.Label
    Protected WithEvents lblKodeDokter As System.Web.UI.WebControls.Label
    Protected WithEvents lblNmDokter As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Panel made visible only when the loaded payment type equals
    ''' HisConfiguration.SetVar_KdJmBayarPerusahaan, and hidden otherwise and on first load.
    ''' </summary>
    Protected WithEvents pnlinstansi As System.Web.UI.WebControls.Panel
    Protected WithEvents btnCetak As System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Page Event"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Either throws before any control is touched or, on the first request only, resets the inputs
    ''' and wires the client-side lookup dialogs; postbacks keep their view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The access check runs on every request, postbacks included.
        If Not Me("B117") Then
            ' Throwing here ends the request, so neither the first-load setup below nor any button
            ' or text-change handler runs for a user who fails the check.
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        If Not IsPostBack Then
            prepareScreen()

            ' The registration number is read in the browser at click time rather than baked in
            ' now, so the prescription dialog sees whatever registration the user has typed since
            ' the page loaded.
            Me.lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRI('" & Me.txtNoResep.ClientID & "', document.getElementById('" & Me.txtNoRegistrasi.ClientID & "').value);")
            Me.lbtnNoRegistrasi.Attributes.Add("OnClick", "ShowDialogRegistrasiRI('" & Me.txtNoRegistrasi.ClientID & "');")

            ' Starts hidden; only a successful registration lookup with the company payment type
            ' shows it again.
            CommonFunction.ShowPanel(Me.pnlinstansi, False)

            Me.DataBind()
        End If
    End Sub

#End Region

#Region "Private Method"
    ''' <summary>
    ''' Clears just the two inputs and the summary label; the detail labels are cleared by the
    ''' registration handler when a lookup finds nothing.
    ''' </summary>
    Private Sub prepareScreen()
        txtNoResep.Text = String.Empty
        txtNoRegistrasi.Text = String.Empty
        Me.lbtnNamaPasienInfo.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Escapes text for a VBScript double-quoted literal inside an HTML script block, and returns
    ''' an empty string for Nothing. Quotes are doubled first, before the other replacements add
    ''' their own quote marks, because reversing the order would double those added quotes and break
    ''' the literal. "&lt;/" is split so the HTML parser never sees a closing tag inside the script,
    ''' and CR/LF become concatenated vbCr/vbLf. Example: a"b&lt;/c becomes a""b&lt;" &amp; "/c.
    ''' </summary>
    Private Shared Function VbsText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("""", """""").Replace("</", "<"" & ""/").Replace(vbCr, """ & vbCr & """).Replace(vbLf, """ & vbLf & """)
    End Function
#End Region

    ''' <summary>
    ''' Runs on postback when the registration box changed; a lookup with rows fills every patient
    ''' label, and an empty result clears them all, including the doctor name and the prescription
    ''' box.
    ''' </summary>
    Private Sub txtNoRegistrasi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoRegistrasi.TextChanged
        Dim myBusinessObject As BussinessRules.resepri

        myBusinessObject = New BussinessRules.resepri
        With myBusinessObject
            .NoReg = Trim(txtNoRegistrasi.Text)

            ' The patient fields read below come from this business object after the lookup, so
            ' they are only meaningful inside this branch.
            If .GetPatientRIDataByNoreg(Trim(Me.txtNoRegistrasi.Text)).Rows.Count > 0 Then
                Me.lblNoRm.Text = Trim(.NoRM.Value)
                Me.lbtnNamaPasienInfo.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value) + "<br />" + Trim(.NmDokter.Value) + "<br />" + Trim(.NmPerusahaan.Value)
                Me.lbtnNamaPasien.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value)
                ' Upper-cased before comparing, so "l" and "p" map too; any other code leaves the
                ' gender label empty.
                Dim _Temp As String = Trim(.KdSeks.Value.ToUpper)

                If _Temp = "L" Then
                    Me.lblJenisKelamin.Text = "Laki - laki"
                ElseIf _Temp = "P" Then
                    Me.lblJenisKelamin.Text = "Perempuan"
                Else
                    Me.lblJenisKelamin.Text = String.Empty
                End If

                Me.lbtnAlamat.Text = Trim(.Alamat.Value)
                Me.lblTelp.Text = Trim(.Telp.Value)
                ' Shows only the date part of the birth date, as day-month-year.
                Me.lbtnTglLahir.Text = Format(.TgLahir.Value.Date, "dd-MM-yyyy")

                Me.lblKodePerusahaan.Text = Trim(.KdPerusahaan.Value.ToUpper)
                Me.lblNmPerusahaan.Text = Trim(.NmPerusahaan.Value)

                Me.lblKdRuang.Text = Trim(.KdRuang.Value)
                Me.lblNmRuang.Text = Trim(.NmRuang.Value)

                Me.lblKdTipeP.Text = Trim(.KdJmBayar.Value)
                Me.lblNmTipeP.Text = Trim(.NmJmBayar.Value)

                Me.lblKdKelas.Text = Trim(.KdKelas.Value)
                Me.lblNmKelas.Text = Trim(.NmKelas.Value)
                Me.lblKdJTKelas.Text = Trim(.kdjtkelas.Value)

                Me.lblNoTT.Text = Trim(.NoTT.Value)

                Me.lblKdCharge.Text = Trim(.KdCharge.Value)
                Me.lblNmCharge.Text = Trim(.NmCharge.Value)

                Me.lblKodeDokter.Text = Trim(.KdDokter.Value)

                ' Must run after lblKodeDokter is set, because _OpenDokter reads the doctor code
                ' from that label.
                _OpenDokter()

                ' Both sides are trimmed, so padding in the stored code or the configuration value
                ' does not hide the panel.
                If Me.lblKdTipeP.Text.Trim = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                    CommonFunction.ShowPanel(Me.pnlinstansi, True)
                Else
                    CommonFunction.ShowPanel(Me.pnlinstansi, False)
                End If
                ' Clears any prescription chosen earlier so it does not stay paired with the newly
                ' loaded registration.
                Me.txtNoResep.Text = String.Empty
            Else
                Me.lbtnNamaPasienInfo.Text = String.Empty
                Me.lblNoRm.Text = String.Empty
                Me.lbtnNamaPasien.Text = String.Empty
                Me.lblJenisKelamin.Text = String.Empty
                Me.lbtnAlamat.Text = String.Empty
                Me.lblTelp.Text = String.Empty
                Me.lbtnTglLahir.Text = String.Empty
                Me.lblKodePerusahaan.Text = String.Empty
                Me.lblKodePerusahaan.Text = String.Empty
                Me.lblKdRuang.Text = String.Empty
                Me.lblNmRuang.Text = String.Empty
                Me.lblKdTipeP.Text = String.Empty
                Me.lblNmTipeP.Text = String.Empty
                Me.lblKdKelas.Text = String.Empty
                Me.lblNmKelas.Text = String.Empty
                Me.lblKdJTKelas.Text = String.Empty
                Me.lblNoTT.Text = String.Empty
                Me.lblKdCharge.Text = String.Empty
                Me.lblNmCharge.Text = String.Empty
                Me.lblNmPerusahaan.Text = String.Empty
                Me.lblKodeDokter.Text = String.Empty
                Me.lblNmDokter.Text = String.Empty
                Me.txtNoResep.Text = String.Empty
            End If

        End With
        myBusinessObject.Dispose()
        myBusinessObject = Nothing
    End Sub
    ''' <summary>
    ''' Looks up the doctor whose code is in lblKodeDokter, puts the name in lblNmDokter, and leaves
    ''' it empty when no current record matches.
    ''' </summary>
    Private Sub _OpenDokter()
        Dim myBusinessObject As BussinessRules.Dokter

        myBusinessObject = New BussinessRules.Dokter
        With myBusinessObject
            .Kode = Trim(Me.lblKodeDokter.Text)

            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.lblNmDokter.Text = Trim(.Nama.Value)
            Else
                Me.lblNmDokter.Text = String.Empty
            End If

        End With
        myBusinessObject.Dispose()
        myBusinessObject = Nothing
    End Sub

    ''' <summary>
    ''' Prints the card for the typed registration and prescription, then writes the updated row and
    ''' page counters back to the registration. Nothing prints and no message appears when the
    ''' registration has no patient data. The counters are saved only when the script is actually
    ''' produced.
    ''' </summary>
    Private Sub btnCetak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCetak.Click
        Dim myMGlobal As New SetVar
        ' Maximum rows per page comes from the configuration; CInt throws if that value is not
        ' numeric, and the exception propagates out of the click.
        Dim maxbaris As Integer = CInt(myMGlobal.GetValue("brsmaxcetak", "FM_"))
        Dim Noreg As String
        Dim NoResep As String
        Dim brscetakan As Integer
        Dim halcetak As Integer

        Noreg = txtNoRegistrasi.Text.Trim
        NoResep = txtNoResep.Text.Trim

        Dim myBussObjectReg As New Registrasi
        With myBussObjectReg
            .noreg = Noreg
            ' Loads the stored row and page counters and the registration date, which is used for
            ' both the age and the period line.
            .SelectForCetakKartuObatRI()
            brscetakan = .BrsCetakan.Value
            halcetak = .HalCetakan.Value
        End With

        Dim myBussObjPasien As New BussinessRules.resepri
        Dim umurtahun As Integer
        Dim umurbulan As Integer
        Dim umurhari As Integer
        Dim jeniskel As String

        Try
        ' The patient fields used in the header are populated by this call, so every read below
        ' depends on it having returned rows.
        If Not myBussObjPasien.GetPatientRIDataByNoreg(Noreg).Rows.Count = 0 Then
            Try
                ' Any exception in the date arithmetic is swallowed, so the card still prints with
                ' the age values as far as they had been computed.
                umurtahun = Year(myBussObjectReg.TglReg.Value) - Year(myBussObjPasien.TgLahir.Value)
                umurbulan = Month(myBussObjectReg.TglReg.Value) - Month(myBussObjPasien.TgLahir.Value)
                umurhari = Day(myBussObjectReg.TglReg.Value) - Day(myBussObjPasien.TgLahir.Value)
                If umurhari < 0 Then
                    ' Borrows days using the length of the month before the registration date.
                    ' Example: born 20-01-1990, registered 05-03-2020 gives 30 Th, 2 Bl, -15 Hr.
                    ' February 2020 has 29 days, so this becomes 30 Th,
                    ' 1 Bl, 14 Hr.
                    umurhari = umurhari + Day(myBussObjectReg.TglReg.Value.AddDays(-Day(myBussObjectReg.TglReg.Value)))
                    umurbulan = umurbulan - 1
                End If
                ' Borrows a year when the month difference is negative. Example: born 20-11-1990,
                ' registered 05-03-2020 gives 30, -8, -15; the day step makes it 14 days and -9
                ' months, and this step makes it 3 months and 29 years.
                If umurbulan < 0 Then
                    umurbulan = umurbulan + 12
                    umurtahun = umurtahun - 1
                End If
            Catch ex As Exception

            End Try
            ' Any code other than "L" prints as female here, unlike the screen, which leaves
            ' unknown codes blank.
            If myBussObjPasien.KdSeks.Value.Trim = "L" Then
                jeniskel = "Laki - laki"
            Else
                jeniskel = "Perempuan"
            End If

            ' Current hospital record whose name, address and phone numbers fill the page header.
            Dim myBusRs As New DRAVANIX.Common.BussinessRules.datars
            Dim myDTRs As DataTable = myBusRs.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

            Dim mydt As DataTable
            Dim myBusObjResep As ResepRiHd
            Dim mydobjDT As ResepRiDt
            mydt = New DataTable
            myBusObjResep = New ResepRiHd
            With myBusObjResep
                .Noresep = NoResep
                ' Loads the prescription header, which supplies the posting flag and the
                ' prescription date printed on the first row.
                .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                mydobjDT = New ResepRiDt
                mydobjDT.Noresep = NoResep.Trim
                mydt = mydobjDT.SelectByNoResep(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                ' Prints only when the prescription is posted and has detail rows. Both sides are
                ' always evaluated because And does not short-circuit; an unknown prescription has
                ' no posting value (IsTrue is False for it).
                If (mydt.Rows.Count > 0) And (.Posting.IsTrue) Then

                    Dim sbTemp As New StringBuilder
                    sbTemp.Append(Environment.NewLine & "<script language=vbscript> " & Environment.NewLine)
                    sbTemp.Append("Dim CurrentPrinter" & Environment.NewLine)
                    sbTemp.Append("Dim obj" & Environment.NewLine)
                    ' The object is created in the browser by the emitted script, so the page only
                    ' produces text; the printing itself happens on the client when the page
                    ' renders.
                    sbTemp.Append("Set obj = CreateObject(""QTLIB.TMU200"")" & Environment.NewLine)
                    sbTemp.Append("obj.SetupPrinter """ & Trim(HisConfiguration.SetVar_FontSize) & """, """ & Trim(HisConfiguration.SetVar_Fontname) & """" & Environment.NewLine)

                    Dim i As Integer
                    Dim vHasil As String
                    Dim vHasil1 As String
                    Dim vHasil2 As String
                    Dim vHasil3 As String
                    Dim vHasil4 As String
                    Dim vHasil5 As String
                    Dim vHasil6 As String
                    Dim totharga As Double
                    Dim totdiskon As Double
                    Dim totem As Double


                    While i < mydt.Rows.Count
                        ' A new page header starts when the counter is zero or at or past the
                        ' maximum. Example with maxbaris 60 and a stored 0: the first row prints a
                        ' header, the page becomes stored+1 and the counter becomes 18, then each
                        ' row adds 1.
                        If (brscetakan >= maxbaris Or brscetakan = 0) Then
                            ' The closing rule and two blank lines are emitted only when the
                            ' counter equals the maximum exactly, so an overshoot goes straight to
                            ' the new header.
                            If (brscetakan = maxbaris) Then
                                sbTemp.Append("obj.PrintString """ & CommonFunction.ReplicateString("=", 121) & """" & Environment.NewLine)
                                sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                                sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                            End If
                            brscetakan = 0
                            ' Page numbers continue from the stored count, so a card printed over
                            ' several sessions keeps numbering its pages.
                            halcetak = halcetak + 1
                            sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                            sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                            ' The hospital name is padded to 80 characters and the page number is
                            ' right-aligned in 10, keeping "Hal : n" at a fixed column.
                            sbTemp.Append("obj.PrintString """ & VbsText(CommonFunction.StringLeftAlignment(Trim(myBusRs.nmrs.Value), 80)) & CommonFunction.StringRightAlignment("Hal : " & halcetak.ToString, 10) & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & VbsText(Trim(myBusRs.almrs1.Value)) & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString ""Telp. " & VbsText(Trim(myBusRs.noteleponrs1.Value)) & "," & VbsText(Trim(myBusRs.noteleponrs2.Value)) & "," & VbsText(Trim(myBusRs.noteleponrs3.Value)) & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringCenterAlignment("KARTU OBAT RAWAT INAP", 170) & """" & Environment.NewLine)
                            ' Period runs from the registration date to the server's current date
                            ' at print time.
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringCenterAlignment("Periode : " & Format(myBussObjectReg.TglReg.Value, "dd-MM-yyyy") & " s/d " & Format(Date.Now, "dd-MM-yyyy"), 160) & """" & Environment.NewLine)

                            sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("No. Registrasi  : ", 18) & VbsText(CommonFunction.StringLeftAlignment(Noreg, 60)) & CommonFunction.StringLeftAlignment("Ruang Rawat   : ", 16) & VbsText(myBussObjPasien.NmRuang.Value.Trim) & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("No. Rekam Medis : ", 18) & VbsText(CommonFunction.StringLeftAlignment(myBussObjPasien.NoRM.Value.Trim, 60)) & CommonFunction.StringLeftAlignment("Kelas         : ", 16) & VbsText(myBussObjPasien.NmKelas.Value.Trim) & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("Pasien          : ", 18) & VbsText(CommonFunction.StringLeftAlignment(myBussObjPasien.Nama.Value.Trim & " " & myBussObjPasien.Marga.Value.Trim, 60)) & CommonFunction.StringLeftAlignment("Tempat Tidur  : ", 16) & VbsText(myBussObjPasien.NoTT.Value) & """" & Environment.NewLine)
                            ' When the payment type equals the configured "kdjmbayarpbd" value,
                            ' the payer column shows the payment type name; otherwise it shows the
                            ' company name.
                            If myBussObjPasien.KdJmBayar.Value.Trim = myMGlobal.GetValue("kdjmbayarpbd", "RS_").Trim Then
                                sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("Penjamin Bayar  : ", 18) & VbsText(CommonFunction.StringLeftAlignment(myBussObjPasien.NmJmBayar.Value.Trim, 60)) & CommonFunction.StringLeftAlignment("Jenis Kelamin : ", 16) & jeniskel & """" & Environment.NewLine)
                            Else
                                sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("Penjamin Bayar  : ", 18) & VbsText(CommonFunction.StringLeftAlignment(myBussObjPasien.NmPerusahaan.Value.Trim, 60)) & CommonFunction.StringLeftAlignment("Jenis Kelamin : ", 16) & jeniskel & """" & Environment.NewLine)
                            End If
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("Dokter          : ", 18) & VbsText(CommonFunction.StringLeftAlignment(myBussObjPasien.NmDokter.Value.Trim, 60)) & CommonFunction.StringLeftAlignment("Umur          : ", 16) & umurtahun.ToString.Trim & " Th, " & umurbulan.ToString.Trim & " Bl, " & umurhari.ToString.Trim & " Hr" & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)

                            sbTemp.Append("obj.PrintString """ & CommonFunction.ReplicateString("=", 121) & """" & Environment.NewLine)
                            ' The columns are 10, 10, 40, 10, 6, 10, 8, 8, 4 and 4 characters
                            ' wide, each followed by one space, giving 120 characters under the
                            ' 121-character rules; the detail and total lines use the same widths.
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment("No.Resep", 10) & " " & CommonFunction.StringLeftAlignment("Tgl.Resep", 10) & " " & CommonFunction.StringLeftAlignment("Nama Obat / ALKES", 40) & " " & CommonFunction.StringLeftAlignment("DSS", 10) & " " & CommonFunction.StringRightAlignment("Qty", 6) & " " & CommonFunction.StringRightAlignment("Harga", 10) & " " & CommonFunction.StringRightAlignment("Embalace", 8) & " " & CommonFunction.StringRightAlignment("Diskon", 8) & " " & CommonFunction.StringRightAlignment("Parf", 4) & " " & CommonFunction.StringRightAlignment("Parf", 4) & " " & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringLeftAlignment(" ", 40) & " " & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringRightAlignment(" ", 6) & " " & CommonFunction.StringRightAlignment(" ", 10) & " " & CommonFunction.StringRightAlignment(" ", 8) & " " & CommonFunction.StringRightAlignment(" ", 8) & " " & CommonFunction.StringRightAlignment("Srh", 4) & " " & CommonFunction.StringRightAlignment("Trm", 4) & " " & """" & Environment.NewLine)
                            sbTemp.Append("obj.PrintString """ & CommonFunction.ReplicateString("=", 121) & """" & Environment.NewLine)
                            ' The header block is counted as 18 rows toward the page maximum.
                            brscetakan = brscetakan + 18

                        ElseIf (i = 0) Then
                            ' For a print that continues mid-page, the first row is preceded by
                            ' one blank line more than the stored row count. Example: a stored 5
                            ' emits 6 blank lines.
                            Dim j As Integer = 0
                            While j <= myBussObjectReg.BrsCetakan.Value
                                sbTemp.Append("obj.PrintString "" """ & Environment.NewLine)
                                j = j + 1
                            End While
                        End If

                        ' The date comes from the prescription header, so it is the same for every
                        ' row and is printed only on the first one.
                        vHasil = Format(myBusObjResep.Tglresep.Value, "dd-MM-yyyy")
                        vHasil1 = ProcessNull.GetString((mydt.Rows(i)("nmdesc1"))).Trim
                        vHasil2 = Format(ProcessNull.GetDecimal(mydt.Rows(i)("qtyditagih")), "#,##0")

                        ' Line amount is quantity times the sum of selling price and difference.
                        ' Example: qty 2, price 1500, difference 100 gives 3200.
                        vHasil3 = CommonFunction.CurrencyAlignment(ProcessNull.GetDecimal(mydt.Rows(i)("qtyditagih")) * (ProcessNull.GetDecimal(mydt.Rows(i)("hargajual")) + ProcessNull.GetDecimal(mydt.Rows(i)("selisih"))), 10).Trim
                        vHasil4 = CommonFunction.CurrencyAlignment(ProcessNull.GetDecimal(mydt.Rows(i)("diskon")), 10).Trim

                        ' The "Embalace" column sums the three fields embalace, embalaceO and
                        ' uangr.
                        vHasil5 = CommonFunction.CurrencyAlignment(ProcessNull.GetDecimal(mydt.Rows(i)("embalace")) + ProcessNull.GetDecimal(mydt.Rows(i)("embalaceO")) + ProcessNull.GetDecimal(mydt.Rows(i)("uangr")), 10).Trim

                        vHasil6 = ProcessNull.GetString((mydt.Rows(i)("aturan"))).Trim

                        ' The total adds each line amount after CommonFunction.pbulat with 50,
                        ' while the row itself prints the amount without it, so the total can
                        ' differ from the sum of the printed rows.
                        totharga = totharga + CommonFunction.pbulat((ProcessNull.GetDecimal(mydt.Rows(i)("qtyditagih")) * (ProcessNull.GetDecimal(mydt.Rows(i)("hargajual")) + ProcessNull.GetDecimal(mydt.Rows(i)("selisih")))), 50)

                        totdiskon = totdiskon + ProcessNull.GetDecimal(mydt.Rows(i)("diskon"))
                        totem = totem + ProcessNull.GetDecimal(mydt.Rows(i)("embalace")) + ProcessNull.GetDecimal(mydt.Rows(i)("embalaceO")) + ProcessNull.GetDecimal(mydt.Rows(i)("uangr"))

                        ' Only the first detail row carries the prescription number and date;
                        ' later rows leave those two columns blank.
                        If i = 0 Then
                            sbTemp.Append("obj.PrintString """ & VbsText(CommonFunction.StringLeftAlignment(NoResep, 10)) & " " & CommonFunction.StringLeftAlignment(vHasil, 10) & " " & VbsText(CommonFunction.StringLeftAlignment(vHasil1, 40)) & " " & VbsText(CommonFunction.StringLeftAlignment(vHasil6, 10)) & " " & CommonFunction.StringRightAlignment(vHasil2, 6) & " " & CommonFunction.StringRightAlignment(vHasil3, 10) & " " & CommonFunction.StringRightAlignment(vHasil5, 8) & " " & CommonFunction.StringRightAlignment(vHasil4, 8) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & """" & Environment.NewLine)
                        Else
                            sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringLeftAlignment(" ", 10) & " " & VbsText(CommonFunction.StringLeftAlignment(vHasil1, 40)) & " " & VbsText(CommonFunction.StringLeftAlignment(vHasil6, 10)) & " " & CommonFunction.StringRightAlignment(vHasil2, 6) & " " & CommonFunction.StringRightAlignment(vHasil3, 10) & " " & CommonFunction.StringRightAlignment(vHasil5, 8) & " " & CommonFunction.StringRightAlignment(vHasil4, 8) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & """" & Environment.NewLine)
                        End If

                        i = i + 1
                        ' Each detail row advances the counter by one, so the page check at the
                        ' top of the loop can break mid-prescription.
                        brscetakan = brscetakan + 1
                    End While

                    ' Totals line uses the same column widths as the detail rows, with "Total"
                    ' placed in the quantity column.
                    sbTemp.Append("obj.PrintString """ & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringLeftAlignment(" ", 40) & " " & CommonFunction.StringLeftAlignment(" ", 10) & " " & CommonFunction.StringRightAlignment("Total", 6) & " " & CommonFunction.CurrencyAlignment(totharga, 10) & " " & CommonFunction.CurrencyAlignment(totem, 8) & " " & CommonFunction.CurrencyAlignment(totdiskon, 8) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & CommonFunction.StringRightAlignment(" ", 4) & " " & """" & Environment.NewLine)

                    sbTemp.Append("obj.PrintString """ & CommonFunction.ReplicateString("-", 121) & """" & Environment.NewLine)
                    sbTemp.Append("obj.EndDocument" & Environment.NewLine)
                    sbTemp.Append("</script>")
                    ' The key "printKartu" registers the block once per response; it runs when the
                    ' browser loads the returned page.
                    Page.RegisterClientScriptBlock("printKartu", sbTemp.ToString)

                    'Update Brs&HalCetak
                    brscetakan = brscetakan + 2
                    ' The counter saved here also covers the total and separator lines, so the
                    ' next print resumes below them or starts a new page.
                    With myBussObjectReg
                        .noreg = Noreg
                        .BrsCetakan = CShort(brscetakan)
                        .HalCetakan = CShort(halcetak)
                        .UpdateCetakKartuObatRI()
                    End With

                ElseIf Not myBusObjResep.Posting.IsTrue Then
                    ' Checked before the detail count, so a prescription that is unposted and has
                    ' no details reports only that it is unposted.
                    CommonFunction.MsgBox(Me, "Maaf, Resep Belum Di Posting")
                Else
                    ' Reached when the prescription is posted but has no detail rows.
                    CommonFunction.MsgBox(Me, "Maaf, Resep Tidak Mempunyai Detail")
                End If
                ' These objects are cleared to Nothing here, so the Finally block below skips the
                ' two it also handles.
                mydobjDT.Dispose()
                mydobjDT = Nothing
                myBusObjResep.Dispose()
                myBusObjResep = Nothing
                myBussObjectReg.Dispose()
                myBussObjectReg = Nothing
                myBussObjPasien.Dispose()
                myBussObjPasien = Nothing
            End With
            myBusRs.Dispose()
        End If
        Finally
            ' Disposes the registration and patient objects on paths that did not already clear
            ' them, such as a patient lookup with no rows or an exception thrown mid-print.
            If Not myBussObjectReg Is Nothing Then myBussObjectReg.Dispose()
            If Not myBussObjPasien Is Nothing Then myBussObjPasien.Dispose()
        End Try
    End Sub

End Class
End Namespace
