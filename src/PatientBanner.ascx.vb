' Fills a patient banner user control with registration, patient, payer and ward details for one
' visit. The AppID code picks the source: "RI_" reads an inpatient registration, "RJ_" an
' outpatient one and "RD_" an emergency one, each through its own registration business-rules
' class. The host sets RegistrationNo, AppID and JobOrderNo and then calls
' GetPatientBannerInformation. Each private _Open helper takes a code, queries one business-rules
' object, returns a display name or a fallback, and disposes the object. _OpenPasien and
' _UpdateUmur write patient labels directly, and _GetJumlahHariRawat reads the registration number
' back from its label, so the order of label writes matters.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.Web

''' <summary>
''' Derives from ModuleBase, whose MB_CacheLoggedOnUser gates all loading in
''' GetPatientBannerInformation.
''' </summary>
Public MustInherit Class PatientBanner
    Inherits DRAVANIX.Web.ModuleBase


#Region "Page Property"

    ''' <summary>
    ''' Registration number to look up. It is trimmed before every query, while lblRegistrationNo
    ''' shows the untrimmed value. _OpenInstansi also reads it directly for the inpatient payer
    ''' lookup.
    ''' </summary>
    Private _RegistrationNo As String = String.Empty
    ''' <summary>
    ''' Shown trimmed in lblNoJobOrder after the AppID branch, whichever branch ran.
    ''' </summary>
    Private _JobOrderNo As String = String.Empty
    Private _KdPMedis As String = String.Empty
    ''' <summary>
    ''' Branch selector, compared exactly, case and spaces included, against "RI_", "RJ_" and "RD_".
    ''' Any other value skips the registration lookup and the panel toggling entirely.
    ''' </summary>
    Private _AppID As String = String.Empty

#End Region


    ''' <summary>
    ''' Does nothing, so the banner is filled only when a host calls GetPatientBannerInformation
    ''' after setting the properties.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub


    ''' <summary>
    ''' Toggles the panels for the visit type, loads the registration and fills labels through the
    ''' _Open helpers. When the record is missing, it blanks every registration label and sets the
    ''' time to "00:00". The pharmacy and job order labels are set afterwards for any AppID, even
    ''' one that matched no branch.
    ''' </summary>
    Public Sub GetPatientBannerInformation()
        ' With no cached logged-on user the method returns without changing any control.
        If MB_CacheLoggedOnUser IsNot Nothing Then
            ' Both fields start as empty strings, so this check passes unless a caller assigned
            ' Nothing.
            If _RegistrationNo IsNot Nothing And _AppID IsNot Nothing Then
                Select Case _AppID
                    Case "RI_"
                        ' Inpatient layout: the class and room panels are shown, and the
                        ' outpatient unit, visit type and triage panels are hidden.
                        CommonFunction.ShowPanel(pnlInfoKelasRawat, True)
                        CommonFunction.ShowPanel(pnlInfoRuangRawat, True)
                        CommonFunction.ShowPanel(pnlInfoUnitNonInpatient, False)
                        CommonFunction.ShowPanel(pnlJenisKunjungan, False)
                        CommonFunction.ShowPanel(pnlTriage, False)

                        Dim _classes As New BussinessRules.RawatInap.Registrasi
                        With _classes
                            .Noreg = _RegistrationNo.Trim
                            ' A row count above zero is taken as found, and the properties read
                            ' afterwards supply the labels.
                            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                lblRegistrationNo.Text = _RegistrationNo
                                lblNoRM.Text = .Norm.Value.ToString.Trim
                                ' Fills the name, allergy, notes, birth date, sex, photo and age
                                ' labels from the record number just displayed.
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                ' MMM gives the month abbreviation of the current culture.
                                lblTglRegistrasi.Text = Format(.TglMasuk.Value, "dd-MMM-yyyy")
                                lblJamRegistrasi.Text = .Jammasuk.Value.ToString.Trim()
                                lblPengirim.Text = Me._OpenPengirim(.Kdpengirim.Value.ToString.Trim(), .Nopengirim.Value.ToString.Trim())
                                ' Inpatients pass no institution code, so _OpenInstansi finds it
                                ' through the registration's payer record instead.
                                lblPenjamin.Text = Me._OpenInstansi(.Kdjmbayar.Value.ToString.Trim(), _AppID.Trim)
                                ' The SMF comes from the attending doctor's record and stays blank
                                ' if that doctor is inactive.
                                lblSMF.Text = Me._OpenSMFByDokter(.Kddokter.Value.ToString.Trim)
                                lblNamaRuang.Text = Me._OpenRuang(.Kdruang.Value.ToString.Trim)
                                lblNamaKelas.Text = Me._OpenKelas(.Kdkelas.Value.ToString.Trim)
                                ' Kdcharge is resolved with the same class lookup as Kdkelas, so
                                ' both labels show class names.
                                lblNamaKelasCharge.Text = Me._OpenKelas(.Kdcharge.Value.ToString.Trim)
                                lblNoTT.Text = .Nott.Value.ToString.Trim
                                lblNamaDokter.Text = Me._OpenDokter(.Kddokter.Value.ToString.Trim)
                            Else
                                ' Not found: every registration label is cleared, including labels
                                ' inside panels this branch hides.
                                lblRegistrationNo.Text = String.Empty
                                lblNoRM.Text = String.Empty
                                ' Passes the now empty record number. When no patient has an empty
                                ' number, _OpenPasien takes its no-match branch and resets the
                                ' patient labels and age.
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                lblJenisKelamin.Text = String.Empty
                                lblTglRegistrasi.Text = String.Empty
                                lblJamRegistrasi.Text = "00:00"
                                lblPengirim.Text = String.Empty
                                lblPenjamin.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblSMF.Text = String.Empty
                                lblNamaUnit.Text = String.Empty
                                lblNamaRuang.Text = String.Empty
                                lblNamaKelas.Text = String.Empty
                                lblNamaKelasCharge.Text = String.Empty
                                lblNoTT.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblJenisKunjungan.Text = String.Empty
                            End If
                        End With
                        _classes.Dispose()
                        _classes = Nothing
                        ' Must run after lblRegistrationNo is set, because the days-of-stay query
                        ' reads the number back from that label. In the not-found case it queries
                        ' with an empty number.
                        Me._GetJumlahHariRawat()

                    Case "RJ_"
                        ' Outpatient layout: the unit and visit type panels are shown, and the
                        ' class, room and triage panels are hidden.
                        CommonFunction.ShowPanel(pnlInfoKelasRawat, False)
                        CommonFunction.ShowPanel(pnlInfoRuangRawat, False)
                        CommonFunction.ShowPanel(pnlInfoUnitNonInpatient, True)
                        CommonFunction.ShowPanel(pnlJenisKunjungan, True)
                        CommonFunction.ShowPanel(pnlTriage, False)

                        Dim _classes As New BussinessRules.Registrasi
                        With _classes
                            .noreg = _RegistrationNo.Trim
                            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                lblRegistrationNo.Text = _RegistrationNo
                                lblNoRM.Text = .Norm.Value.ToString.Trim
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                lblTglRegistrasi.Text = Format(.TglReg.Value, "dd-MMM-yyyy")
                                lblJamRegistrasi.Text = .JamReg.Value.ToString.Trim()
                                lblPengirim.Text = Me._OpenPengirim(.KdPengirim.Value.ToString.Trim(), .NoPengirim.Value.ToString.Trim())
                                ' Outpatients pass the registration's company code, which is used
                                ' directly as the institution code.
                                lblPenjamin.Text = Me._OpenInstansi(.KdJmBayar.Value.ToString.Trim(), _AppID.Trim, .KdPerusahaan.Value.ToString.Trim)
                                lblSMF.Text = Me._OpenSMFByDokter(.KdDokter.Value.ToString.Trim)
                                lblNamaUnit.Text = Me._OpenPoliklinik(.KdPoli.Value.ToString.Trim)
                                lblNamaDokter.Text = Me._OpenDokter(.KdDokter.Value.ToString.Trim)
                                ' The visit type is the stdfield name for field TPVISIT and this
                                ' registration's visit type code, or empty if nothing matches.
                                lblJenisKunjungan.Text = Me._OpenFromStdfield("TPVISIT", .kdtipevisit.Value.ToString.Trim)
                            Else
                                lblRegistrationNo.Text = String.Empty
                                lblNoRM.Text = String.Empty
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                lblJenisKelamin.Text = String.Empty
                                lblTglRegistrasi.Text = String.Empty
                                lblJamRegistrasi.Text = "00:00"
                                lblPengirim.Text = String.Empty
                                lblPenjamin.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblSMF.Text = String.Empty
                                lblNamaUnit.Text = String.Empty
                                lblNamaRuang.Text = String.Empty
                                lblNamaKelas.Text = String.Empty
                                lblNamaKelasCharge.Text = String.Empty
                                lblNoTT.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblJenisKunjungan.Text = String.Empty
                            End If
                        End With
                        _classes.Dispose()
                        _classes = Nothing
                    Case "RD_"
                        ' Emergency layout: the same as outpatient, plus the triage panel.
                        CommonFunction.ShowPanel(pnlInfoKelasRawat, False)
                        CommonFunction.ShowPanel(pnlInfoRuangRawat, False)
                        CommonFunction.ShowPanel(pnlInfoUnitNonInpatient, True)
                        CommonFunction.ShowPanel(pnlJenisKunjungan, True)
                        CommonFunction.ShowPanel(pnlTriage, True)

                        Dim _classes As New BussinessRules.RawatDarurat.Registrasi
                        With _classes
                            .NoReg = _RegistrationNo.Trim
                            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                lblRegistrationNo.Text = _RegistrationNo
                                lblNoRM.Text = .NoRM.Value.ToString.Trim
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                lblTglRegistrasi.Text = Format(.tgldatang.Value, "dd-MMM-yyyy")
                                lblJamRegistrasi.Text = .jamdatang.Value.ToString.Trim()
                                lblPengirim.Text = Me._OpenPengirim(.kdpengirim.Value.ToString.Trim(), .nopengirim.Value.ToString.Trim())
                                lblPenjamin.Text = Me._OpenInstansi(.kdjmbayar.Value.ToString.Trim(), _AppID.Trim, .kdperusahaan.Value.ToString.Trim)
                                lblSMF.Text = Me._OpenSMFByDokter(.kddokter.Value.ToString.Trim)
                                ' The emergency unit name is fixed text rather than a lookup.
                                lblNamaUnit.Text = "Instalasi Gawat Darurat"
                                lblNamaDokter.Text = Me._OpenDokter(.kddokter.Value.ToString.Trim)
                                ' The visit type comes from a boolean on the registration instead
                                ' of a stdfield lookup.
                                If .KunjunganBaru.Value Then
                                    lblJenisKunjungan.Text = "KUNJUNGAN BARU"
                                Else
                                    lblJenisKunjungan.Text = "KUNJUNGAN LAMA"
                                End If
                                ' The triage code sets the panel colour: 01 red, 02 yellow, 04
                                ' green, 05 black. Any other value, including 03 or an empty code,
                                ' gives grey.
                                Select Case .triage.Value.ToString.Trim
                                    Case "01"
                                        pnlTriage.BackColor = ColorTranslator.FromHtml("#CC0000")
                                    Case "02"
                                        pnlTriage.BackColor = ColorTranslator.FromHtml("#FFFF00")
                                    Case "04"
                                        pnlTriage.BackColor = ColorTranslator.FromHtml("#33CC00")
                                    Case "05"
                                        pnlTriage.BackColor = ColorTranslator.FromHtml("#000000")
                                    Case Else
                                        pnlTriage.BackColor = ColorTranslator.FromHtml("#999999")
                                End Select
                            Else
                                lblRegistrationNo.Text = String.Empty
                                lblNoRM.Text = String.Empty
                                Me._OpenPasien(lblNoRM.Text.Trim)
                                lblJenisKelamin.Text = String.Empty
                                lblTglRegistrasi.Text = String.Empty
                                lblJamRegistrasi.Text = "00:00"
                                lblPengirim.Text = String.Empty
                                lblPenjamin.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblSMF.Text = String.Empty
                                lblNamaUnit.Text = String.Empty
                                lblNamaRuang.Text = String.Empty
                                lblNamaKelas.Text = String.Empty
                                lblNamaKelasCharge.Text = String.Empty
                                lblNoTT.Text = String.Empty
                                lblNamaDokter.Text = String.Empty
                                lblJenisKunjungan.Text = String.Empty
                                ' Resets the triage colour to grey, so the colour from a
                                ' previously shown registration is not kept.
                                pnlTriage.BackColor = ColorTranslator.FromHtml("#999999")
                            End If
                        End With
                        _classes.Dispose()
                        _classes = Nothing
                End Select
                ' Fixed text written after the Select, so it appears for every AppID.
                lblNamaPenunjangMedis.Text = "FARMASI"
                lblNoJobOrder.Text = _JobOrderNo.Trim
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads one patient by medical record number and writes the patient labels, photo and age
    ''' directly instead of returning a value. It is also used with an empty number to reset those
    ''' labels.
    ''' </summary>
    Private Sub _OpenPasien(ByVal _norm As String)
        Dim _classes As New BussinessRules.Pasien
        With _classes
            .Norm = New SqlTypes.SqlString(_norm.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' Nama and Marga are trimmed separately and then joined with a space, so a blank
                ' Marga leaves a trailing space.
                lblNamaPasien.Text = .Nama.Value.ToString.Trim & " " & .Marga.Value.ToString.Trim
                lblAlergi.Text = .Alergi.Value.ToString.Trim
                lblCatatan.Text = .Catatan.ToString.Trim
                lblTglLahir.Text = Format(.TglLahir.Value, "dd-MMM-yyyy")
                lblJenisKelamin.Text = Me._OpenFromStdfield("KDSEKS", .kdseks.Value.ToString.Trim)

                ' A stored photo file name wins. Its path is the "imgpath" setting for "RS_" with
                ' the file name appended, with no separator added. Without a file, sex code "L"
                ' picks the male image and any other code the female one.
                If Len(.NmFile.ToString.Trim) > 0 Then
                    Dim _setvar As New SetVar
                    imgPatient.Src = _setvar.GetValue("imgpath", "RS_").ToString.Trim & .NmFile.Trim
                    _setvar = Nothing
                Else
                    If .kdseks.Value.Trim = "L" Then
                        imgPatient.Src = "/qislib/images/patient.png"
                    Else
                        imgPatient.Src = "/qislib/images/patientfemale.png"
                    End If
                End If
                ' Age is computed from the birth date only when a patient was found. The no-match
                ' branch below sets all three parts to "0".
                Me._UpdateUmur(.TglLahir.Value)
            Else
                ' No patient found: allergy and notes show "-", the default image is used, and age
                ' is zero.
                lblNamaPasien.Text = String.Empty
                lblAlergi.Text = "-"
                lblCatatan.Text = "-"
                lblTglLahir.Text = String.Empty
                lblJenisKelamin.Text = String.Empty
                imgPatient.Src = "/qislib/images/patient.png"
                lblUmurTahun.Text = "0"
                lblUmurBulan.Text = "0"
                lblUmurHari.Text = "0"
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Sub

    ''' <summary>
    ''' Returns the room name for a room code, or empty when no current room matches.
    ''' </summary>
    Private Function _OpenRuang(ByVal _kdruang As String) As String
        Dim _classes As New BussinessRules.ruang
        With _classes
            .kdruang = New SqlTypes.SqlString(_kdruang.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenRuang = .nmruang.Value.ToString.Trim
            Else
                _OpenRuang = String.Empty
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Returns the class name for a class code, or empty when none matches. It is used for both the
    ''' care class and the charge class.
    ''' </summary>
    Private Function _OpenKelas(ByVal _kdkelas As String) As String
        Dim _classes As New BussinessRules.Kelas
        With _classes
            .KdKelas = New SqlTypes.SqlString(_kdkelas.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenKelas = .NmKelas.Value.ToString.Trim
            Else
                _OpenKelas = String.Empty
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Returns the clinic name for an outpatient clinic code, or empty when none matches.
    ''' </summary>
    Private Function _OpenPoliklinik(ByVal _kdpoliklinik As String) As String
        Dim _classes As New BussinessRules.Poli
        With _classes
            .kdpoli = New SqlTypes.SqlString(_kdpoliklinik.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenPoliklinik = .nmpoli.Value.ToString.Trim
            Else
                _OpenPoliklinik = String.Empty
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Returns the doctor's name for a doctor code, or empty when no current doctor matches.
    ''' </summary>
    Private Function _OpenDokter(ByVal _kddokter As String) As String
        Dim _classes As New BussinessRules.Dokter
        With _classes
            .Kode = New SqlTypes.SqlString(_kddokter.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenDokter = .Nama.Value.ToString.Trim
            Else
                _OpenDokter = String.Empty
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Resolves a doctor code to an SMF name in two lookups: doctor to SMF code, then SMF code to
    ''' name. The result stays empty whenever either lookup fails.
    ''' </summary>
    Private Function _OpenSMFByDokter(ByVal _kddokter As String) As String
        Dim _kdsmf As String = String.Empty
        _OpenSMFByDokter = String.Empty

        Dim _dokter As New BussinessRules.Dokter
        With _dokter
            .Kode = New SqlTypes.SqlString(_kddokter.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' An inactive doctor gives no SMF code, so the label stays empty even if one is
                ' stored.
                If .Aktif Then
                    _kdsmf = .DokKdSMF.Trim
                Else
                    _kdsmf = String.Empty
                End If
            Else
                _kdsmf = String.Empty
            End If
        End With
        _dokter.Dispose()
        _dokter = Nothing

        ' The SMF table is queried only when an active doctor supplied a code.
        If Not _kdsmf = String.Empty Then
            Dim _classes As New BussinessRules.smf
            With _classes
                .KdSMF = New SqlTypes.SqlString(_kdsmf.Trim)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    _OpenSMFByDokter = .NmSMF.Value.ToString.Trim
                Else
                    _OpenSMFByDokter = String.Empty
                End If
            End With
            _classes.Dispose()
            _classes = Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns a payer display name, falling back to "PASIEN" at every step where nothing matches.
    ''' For "RI_" the institution comes from the registration's payer record; for other AppIDs it
    ''' comes from the optional _kdinstansi argument.
    ''' </summary>
    Private Function _OpenInstansi(ByVal _kdjmbayar As String, ByVal _appID As String, Optional ByVal _kdinstansi As String = "") As String
        ' Payer code "01" returns "PASIEN" at once without any query.
        If _kdjmbayar = "01" Then
            Return "PASIEN"
        Else
            ' Default result, kept when no payer record or institution matches.
            _OpenInstansi = "PASIEN"

            Select Case _appID
                Case "RI_"
                    Dim _pbayar As New BussinessRules.RawatInap.PenjaminBayar
                    With _pbayar
                        ' Uses the control's RegistrationNo rather than a parameter, so that
                        ' property must already be set.
                        .Noreg = New SqlTypes.SqlString(_RegistrationNo.Trim)
                        ' If the registration has no payer row, the institution lookup is skipped
                        ' and the result stays "PASIEN".
                        If .SelectByNoReg.Rows.Count > 0 Then
                            Dim _instansi As New BussinessRules.Instansi
                            With _instansi
                                .Kdinstansi = New SqlTypes.SqlString(_pbayar.Kdinstansi.Value.ToString.Trim)
                                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                    _OpenInstansi = .Nminstansi.Value.ToString.Trim
                                Else
                                    _OpenInstansi = "PASIEN"
                                End If
                            End With
                            _instansi.Dispose()
                            _instansi = Nothing
                        End If
                    End With
                    _pbayar.Dispose()
                    _pbayar = Nothing
                Case Else
                    ' For every AppID other than "RI_", the passed institution code is looked up.
                    ' An omitted code arrives as an empty string.
                    Dim _instansi As New BussinessRules.Instansi
                    With _instansi
                        .Kdinstansi = New SqlTypes.SqlString(_kdinstansi.Trim)
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            _OpenInstansi = .Nminstansi.Value.ToString.Trim
                        Else
                            _OpenInstansi = "PASIEN"
                        End If
                    End With
                    _instansi.Dispose()
                    _instansi = Nothing
            End Select
        End If
    End Function

    ''' <summary>
    ''' The referrer is keyed by type code and number together. When nothing matches, "DATANG
    ''' SENDIRI" is shown.
    ''' </summary>
    Private Function _OpenPengirim(ByVal _kdpengirim As String, ByVal _nopengirim As String) As String
        Dim _classes As New BussinessRules.pengirim
        With _classes
            .kdPengirim = New SqlTypes.SqlString(_kdpengirim.Trim)
            .noPengirim = New SqlTypes.SqlString(_nopengirim.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenPengirim = .nmPengirim.Value.ToString.Trim
            Else
                _OpenPengirim = "DATANG SENDIRI"
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Looks up a code's display name in the stdfield table by field name and code, for example
    ''' "KDSEKS" with the patient's sex code. Returns empty when nothing matches.
    ''' </summary>
    Private Function _OpenFromStdfield(ByVal _kdfield As String, ByVal _kduser As String) As String
        Dim _classes As New BussinessRules.stdfield
        With _classes
            .Kdfield = New SqlTypes.SqlString(_kdfield.Trim)
            .Kduser = New SqlTypes.SqlString(_kduser.Trim)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenFromStdfield = .Nmkduser.Value.ToString.Trim
            Else
                _OpenFromStdfield = String.Empty
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Function

    ''' <summary>
    ''' Shows the inpatient days of stay, or "0" when the query returns no row. It reads the number
    ''' from lblRegistrationNo rather than the field, so it follows whatever registration was
    ''' displayed.
    ''' </summary>
    Private Sub _GetJumlahHariRawat()
        Dim _classes As New BussinessRules.RawatInap.Registrasi
        With _classes
            .Noreg = New SqlTypes.SqlString(lblRegistrationNo.Text.Trim)
            If .SelectForJumlahHariRawat.Rows.Count > 0 Then
                lblHariRawat.Text = .jmharirawat.ToString
            Else
                lblHariRawat.Text = "0"
            End If
        End With
        _classes.Dispose()
        _classes = Nothing
    End Sub

    ''' <summary>
    ''' Splits age into years, months and days by subtracting each calendar part and then borrowing.
    ''' Example: birthday on the 20th of month 3, today the 10th of month 1 twenty-four years later,
    ''' where the previous month has 31 days. The raw values are 24, -2 and -10. Days become 21 and
    ''' months -3; then months become 9 and years 23.
    ''' </summary>
    Private Sub _UpdateUmur(ByVal dtTglLahir As Date)
        Dim iTahun As Integer = Year(Now()) - Year(dtTglLahir)
        Dim iBulan As Integer = Month(Now()) - Month(dtTglLahir)
        Dim iHari As Integer = Microsoft.VisualBasic.DateAndTime.Day(Now()) - Microsoft.VisualBasic.DateAndTime.Day(dtTglLahir)

        If iHari < 0 Then
            ' Subtracting today's day number from today's OLE date lands on the last day of the
            ' previous month, whose day number is that month's length. That length is borrowed
            ' into the day count.
            iHari = iHari + (Microsoft.VisualBasic.DateAndTime.Day(Date.FromOADate(Now.ToOADate - Microsoft.VisualBasic.DateAndTime.Day(DateTime.Now()))))
            iBulan = iBulan - 1
        End If

        ' A negative month difference means this year's birthday month has not yet arrived, so 12
        ' months are borrowed from the years.
        If iBulan < 0 Then
            iBulan = iBulan + 12
            iTahun = iTahun - 1
        End If

        lblUmurTahun.Text = Convert.ToString(iTahun)
        lblUmurBulan.Text = Convert.ToString(iBulan)
        lblUmurHari.Text = Convert.ToString(iHari)
    End Sub

#Region "property"

    ''' <summary>
    ''' Plain stores. Nothing on the banner changes until GetPatientBannerInformation is called
    ''' again.
    ''' </summary>
    Public Property RegistrationNo() As String
        Get
            Return _RegistrationNo
        End Get
        Set(ByVal Value As String)
            _RegistrationNo = Value
        End Set
    End Property

    Public Property JobOrderNo() As String
        Get
            Return _JobOrderNo
        End Get
        Set(ByVal Value As String)
            _JobOrderNo = Value
        End Set
    End Property

    Public Property KdPMedis() As String
        Get
            Return _KdPMedis
        End Get
        Set(ByVal Value As String)
            _KdPMedis = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be one of "RI_", "RJ_" or "RD_" for the registration section to load. It is also passed
    ''' to _OpenInstansi to pick how the payer is found.
    ''' </summary>
    Public Property AppID() As String
        Get
            Return _AppID
        End Get
        Set(ByVal Value As String)
            _AppID = Value
        End Set
    End Property

#End Region

End Class
