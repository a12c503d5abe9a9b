' Builds ZPL label text for the items of one prescription and sends it straight to a label
' printer. GenerateEtiket picks the printer address, opens a print job and dispatches on moduleID
' to one of four private builders. Each builder loads the prescription header, the doctor, the
' patient source and the detail rows through the business-rule classes, then emits one ^XA…^XZ
' block per qualifying detail row. All four builders use the same grid layout and the same FM_
' settings for the pharmacist name, SIPA number, drug-only filter and show-doctor flag. They
' differ in which header, registration and detail classes they read and in a few vertical offsets.
' Separately, each instance holds a SqlConnection created in the constructor and released through
' dispose.
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common

Namespace Web.secure.transaksi
Public Class PrintOtomatis
    ''' <summary>
    ''' Created from HisConfiguration.ConnectionString when the object is built;
    ''' isCloseConnectionDatabase disposes it only if its State is Open and then sets the field to
    ''' Nothing.
    ''' </summary>
    Protected sqlCon As SqlConnection
    Protected strCon As String

    Public Sub New()
        InitClass()
    End Sub

    Private Sub InitClass()
        sqlCon = New SqlConnection(HisConfiguration.ConnectionString)
    End Sub

    ''' <summary>
    ''' Delegates the release of the connection to the overridable isCloseConnectionDatabase, then
    ''' suppresses finalization for this instance, so a subclass that overrides the close step
    ''' changes what dispose releases.
    ''' </summary>
    Public Sub dispose()
        isCloseConnectionDatabase()
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub isCloseConnectionDatabase()
        ' A connection that is not Open is not disposed here; it is only dropped by setting the
        ' field to Nothing below.
        If (sqlCon.State = ConnectionState.Open) Then
            sqlCon.Dispose()
        End If
        sqlCon = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the Try block reaches EndDocPrinter. A blank address or any exception
    ''' leaves the implicit result at False. Recognised moduleID values are "RI_", "RJ_", "RD_" and
    ''' "MD_".
    ''' </summary>
    Public Function GenerateEtiket(NoResep As String, moduleID As String, Optional ByVal strPrintAddress As String = "") As Boolean
        Dim direct As New DRAVANIX.Common.DirectPrinting
        Dim stdfield As New BussinessRules.stdfield
        Dim PrintAddress As String = String.Empty
        ' An explicit address wins after trimming; a blank or whitespace-only argument falls back
        ' to the stdfield entry stored under DirectPrint / FMETIKET.
        If strPrintAddress.Trim = "" Then
            PrintAddress = stdfield.GetValueStdfield("DirectPrint", "FMETIKET")
        Else
            PrintAddress = strPrintAddress.Trim
        End If

        Dim StrPrint As String = String.Empty
        ' With no address, nothing is sent to any printer, stdfield is still disposed in the Else
        ' branch, and the function returns False.
        If Not String.IsNullOrEmpty(PrintAddress) Then
            Try
                ' The order is open, start, send, end. The label text goes out between
                ' StartDocPrinter and EndDocPrinter, so every label built for the prescription
                ' travels in a single document.
                direct.OpenPrinter(PrintAddress)
                direct.StartDocPrinter()

                ' Any other moduleID matches no case, so an empty job is started and ended and the
                ' function still returns True. A builder that finds no header or no rows returns
                ' an empty string, which is sent as is.
                Select Case moduleID
                    Case "RI_"
                        direct.Send(PrintEtiketObatRI(NoResep))
                    Case "RJ_"
                        direct.Send(PrintEtiketObatRJ(NoResep))
                    Case "RD_"
                        direct.Send(PrintEtiketObatRD(NoResep))
                    Case "MD_"
                        direct.Send(PrintEtiketObatBebas(NoResep))
                End Select

                direct.EndDocPrinter()
                GenerateEtiket = True
            Catch ex As Exception
                ' Failures while opening the printer, building the text or sending are published
                ' to ExceptionManager and not rethrown; the caller sees only the False result.
                ExceptionManager.Publish(ex)
            Finally
                ' Runs whether printing succeeded or failed, so stdfield is disposed on both the
                ' success and the exception path.
                stdfield.Dispose()
            End Try
        Else
            stdfield.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Reads ResepRiHd, RawatInap.Registrasi and ResepRiDt. Returns an empty string when the header
    ''' or its registration is not found. Otherwise it returns one blank line followed by one label
    ''' per qualifying detail row.
    ''' </summary>
    Private Function PrintEtiketObatRI(NoResep As String) As String
        Dim StrPrint As String = String.Empty
        Dim Resephd As New BussinessRules.ResepRiHd
        Resephd.Noresep = NoResep

        ' SelectOne loads the header whose Dokter, Noreg and Tglresep are read below; when no
        ' current record matches, StrPrint keeps its empty initial value.
        If Resephd.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

            Dim dokter As New BussinessRules.Dokter
            Dim NmDokter As String = String.Empty
            dokter.Kode = Resephd.Dokter
            ' If the doctor code finds no record, NmDokter stays empty and the doctor field, when
            ' shown, prints blank.
            If dokter.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                NmDokter = String.Format("Dokter : {0}", dokter.Nama)
            End If

            Dim reg As New BussinessRules.RawatInap.Registrasi
            reg.Noreg = Resephd.Noreg

            ' The registration supplies the Norm used to find the patient; without a match the
            ' Else branch returns an empty string.
            If reg.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                Dim Pasien As New BussinessRules.Pasien
                Pasien.Norm = reg.Norm
                ' The patient lookup result is not checked; Norm, Nama and JenisKelamin are read
                ' from the object each time a label is built.
                Pasien.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)


                Dim resepDt As New BussinessRules.ResepRiDt
                resepDt.Noresep = NoResep
                ' Both values come from the FM_ settings and appear on every label: the first
                ' after the Apoteker caption at y=41, the second alone at the start of row y=61.
                Dim apoteker As String = DRAVANIX.Common.Methods.GetSettingParameter("kabagfm", "FM_")
                Dim NoSIPA As String = DRAVANIX.Common.Methods.GetSettingParameter("NoSIPA", "FM_")
                Dim Signature As New DataTable
                Dim rs As New DRAVANIX.Common.BussinessRules.datars
                ' Loads the record whose nmrs is printed in upper case at the top left of each
                ' label.
                rs.SelectOne(Nothing)

                Dim dt As New DataTable
                Dim isDrug As Boolean = True
                ' The doctor line is printed only when this setting trims to exactly "1"; any
                ' other value, including empty, hides it.
                Dim isShowDoc As Boolean = (DRAVANIX.Common.Methods.GetSettingParameter("IsEtkShowDoc", "FM_").Trim = "1")
                ' Only in this builder is the detail query given the CurrentRecord status filter;
                ' the other three call SelectByNoResep with no argument.
                dt = resepDt.SelectByNoResep(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                If dt.Rows.Count > 0 Then
                    Dim TextPrint As New StringBuilder
                    ' A single empty line precedes the first ^XA block; none of the other builders
                    ' add it.
                    TextPrint.AppendLine(String.Empty)

                    For Each row As DataRow In dt.Rows
                        ' With IsEtkDrugOnly set to "1", only rows whose kdgroup trims to "01"
                        ' qualify; otherwise every row passes this test. The setting is looked up
                        ' again for each row.
                        If Methods.GetSettingParameter("IsEtkDrugOnly", "FM_").Trim = "1" Then
                            isDrug = row("kdgroup").ToString.Trim = "01"
                        Else
                            isDrug = True
                        End If

                        ' A row gets a label only when it passes the group test and its jenis
                        ' column is True; And evaluates both sides, so jenis is read even for rows
                        ' that already failed the group test.
                        If isDrug And CBool(row("jenis") = True) Then
                            Dim strObatluar As String
                            ' ObatDalam is converted from its string form; when it converts to
                            ' False, the label carries OBAT LUAR on the right, otherwise that
                            ' field is printed empty.
                            If Not CBool(row("ObatDalam").ToString) Then
                                strObatluar = "OBAT LUAR"
                            Else
                                strObatluar = ""
                            End If

                            Dim ObatName As String = String.Empty
                            ' A non-empty compoundname takes precedence over nmdesc1 as the
                            ' printed name.
                            If row("compoundname").ToString = "" Then
                                ObatName = row("nmdesc1")
                            ElseIf row("compoundname").ToString <> "" Then
                                ObatName = row("compoundname")
                            End If
                            ' With compoundname empty, nmdesc1 "A" and hasiletiket "B", the result
                            ' is "A (B)"; with compoundname "C", it becomes "C (B)".
                            ObatName = String.Format("{0} ({1})", ObatName, row("hasiletiket").ToString)

                            ' Each qualifying detail row becomes its own ^XA…^XZ block, so one
                            ' prescription line gives one label. All the blocks go to the printer
                            ' as one job. ^XA is appended without a line break, so it shares a
                            ' line with ^LL260.
                            TextPrint.Append(String.Format("^XA"))
                            ' Length 260 dots, width 600, home offset 2,1 and darkness 10 are set
                            ' inside every block, so each label stands alone. ^CF0 then selects
                            ' font 0 at 18 by 20 dots for the header rows.
                            TextPrint.AppendLine(String.Format("^LL260"))
                            TextPrint.AppendLine(String.Format("^PW600"))
                            TextPrint.AppendLine(String.Format("^LH2,1^MD10"))
                            TextPrint.AppendLine(String.Format("^CF018,20"))

                            ' The header is a two-column grid. The left column starts at x=2; the
                            ' right column has captions at x=340, colons at 420 and values at 430.
                            ' Rows sit at y=21, 41 and 61, twenty dots apart to suit the 18-dot
                            ' font.
                            TextPrint.AppendLine(String.Format("^FO2,21^FD{0}^FS", rs.nmrs.ToString.ToUpper))

                            TextPrint.AppendLine(String.Format("^FO340,21^FD{0}^FS", "No.Resep"))
                            TextPrint.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                            ' The printed number is taken from the loaded header, trimmed, not
                            ' from the NoResep argument.
                            TextPrint.AppendLine(String.Format("^FO430,21^FD{0}^FS", Resephd.Noresep.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                            TextPrint.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO102,41^FD{0}^FS", apoteker))

                            TextPrint.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.RM"))
                            TextPrint.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,41^FD{0}^FS", Pasien.Norm.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,61^FD{0}^FS", NoSIPA))

                            TextPrint.AppendLine(String.Format("^FO340,61^FD{0}^FS", "Tanggal"))
                            TextPrint.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                            ' Printed as a two-digit day and month and a four-digit year joined by
                            ' dashes.
                            TextPrint.AppendLine(String.Format("^FO430,61^FD{0}^FS", Resephd.Tglresep.Value.ToString("dd-MM-yyyy")))

                            ' PadRight extends the one-character string to 70 underscores, drawn
                            ' at y=81 as a divider under the header rows.
                            TextPrint.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                            TextPrint.AppendLine(String.Format("^CF024,24"))
                            ' In a 24-dot font at y=111, printed as "Pro: " followed by the
                            ' trimmed name and the trimmed JenisKelamin value in parentheses.
                            TextPrint.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", Pasien.Nama.Value.Trim, Pasien.JenisKelamin.Value.Trim))
                            TextPrint.AppendLine(String.Format("^CF028,28"))
                            ' The item name uses the largest font, 28 dots, at y=151, forty dots
                            ' below the patient line.
                            TextPrint.AppendLine(String.Format("^FO2,151^FD{0}^FS", ObatName))

                            ' Instructions use a 22-dot font: ketaturan at y=191, aturanLain at
                            ' y=211 and the optional doctor at y=231. The doctor text ends near
                            ' y=253, inside the 260-dot label length.
                            TextPrint.AppendLine(String.Format("^CF022,22"))
                            TextPrint.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("ketaturan")))
                            TextPrint.AppendLine(String.Format("^FO2,211^FD{0}^FS", row("aturanLain")))
                            If isShowDoc Then
                                TextPrint.AppendLine(String.Format("^FO2,231^FD{0}^FS", NmDokter))
                            End If
                            TextPrint.AppendLine(String.Format("^CF026,26"))
                            ' OBAT LUAR is drawn at x=400 on the ketaturan row (y=191) in a 26-dot
                            ' font, to the right of the instruction text.
                            TextPrint.AppendLine(String.Format("^FO400,191^FD{0}^FS", strObatluar))
                            TextPrint.AppendLine(String.Format("^XZ"))
                        End If
                    Next
                    ' If rows exist but none qualify, this returns just the leading blank line
                    ' appended before the loop.
                    StrPrint = TextPrint.ToString
                End If
            Else
                StrPrint = String.Empty
            End If
        End If
        Return StrPrint
    End Function

    ''' <summary>
    ''' Produces the same label layout from resepHd, Registrasi and resepDt. It adds no leading
    ''' blank line, and its two instruction lines sit twenty dots higher than in PrintEtiketObatRI.
    ''' </summary>
    Private Function PrintEtiketObatRJ(NoResep As String) As String
        Dim StrPrint As String = String.Empty
        Dim Resephd As New BussinessRules.resepHd
        Resephd.Noresep = NoResep

        If Resephd.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

            Dim dokter As New BussinessRules.Dokter
            Dim NmDokter As String = String.Empty
            dokter.Kode = Resephd.Dokter
            If dokter.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                NmDokter = String.Format("Dokter : {0}", dokter.Nama)
            End If

            Dim reg As New BussinessRules.Registrasi
            ' This Registrasi exposes its key as noreg; the patient key is still read from Norm.
            reg.noreg = Resephd.Noreg

            If reg.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                Dim Pasien As New BussinessRules.Pasien
                Pasien.Norm = reg.Norm
                Pasien.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)


                Dim resepDt As New BussinessRules.resepDt
                resepDt.Noresep = NoResep
                Dim apoteker As String = DRAVANIX.Common.Methods.GetSettingParameter("kabagfm", "FM_")
                Dim NoSIPA As String = DRAVANIX.Common.Methods.GetSettingParameter("NoSIPA", "FM_")
                Dim Signature As New DataTable
                Dim rs As New DRAVANIX.Common.BussinessRules.datars
                rs.SelectOne(Nothing)

                Dim dt As New DataTable
                Dim isDrug As Boolean = True
                Dim isShowDoc As Boolean = (DRAVANIX.Common.Methods.GetSettingParameter("IsEtkShowDoc", "FM_").Trim = "1")
                ' The detail query here carries no status argument.
                dt = resepDt.SelectByNoResep()

                If dt.Rows.Count > 0 Then
                    Dim TextPrint As New StringBuilder

                    For Each row As DataRow In dt.Rows
                        If Methods.GetSettingParameter("IsEtkDrugOnly", "FM_").Trim = "1" Then
                            isDrug = row("kdgroup").ToString.Trim = "01"
                        Else
                            isDrug = True
                        End If

                        If isDrug And CBool(row("jenis") = True) Then
                            Dim strObatluar As String
                            If Not CBool(row("ObatDalam").ToString) Then
                                strObatluar = "OBAT LUAR"
                            Else
                                strObatluar = ""
                            End If

                            Dim ObatName As String = String.Empty
                            If row("compoundname").ToString = "" Then
                                ObatName = row("nmdesc1")
                            ElseIf row("compoundname").ToString <> "" Then
                                ObatName = row("compoundname")
                            End If
                            ObatName = String.Format("{0} ({1})", ObatName, row("hasiletiket").ToString)

                            TextPrint.Append(String.Format("^XA"))
                            TextPrint.AppendLine(String.Format("^LL260"))
                            TextPrint.AppendLine(String.Format("^PW600"))
                            TextPrint.AppendLine(String.Format("^LH2,1^MD10"))
                            TextPrint.AppendLine(String.Format("^CF018,20"))

                            TextPrint.AppendLine(String.Format("^FO2,21^FD{0}^FS", rs.nmrs.ToString.ToUpper))

                            TextPrint.AppendLine(String.Format("^FO340,21^FD{0}^FS", "No.Resep"))
                            TextPrint.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,21^FD{0}^FS", Resephd.Noresep.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                            TextPrint.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO102,41^FD{0}^FS", apoteker))

                            TextPrint.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.RM"))
                            TextPrint.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,41^FD{0}^FS", Pasien.Norm.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,61^FD{0}^FS", NoSIPA))

                            TextPrint.AppendLine(String.Format("^FO340,61^FD{0}^FS", "Tanggal"))
                            TextPrint.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,61^FD{0}^FS", Resephd.Tglresep.Value.ToString("dd-MM-yyyy")))

                            TextPrint.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                            TextPrint.AppendLine(String.Format("^CF024,24"))
                            TextPrint.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", Pasien.Nama.Value.Trim, Pasien.JenisKelamin.Value.Trim))
                            TextPrint.AppendLine(String.Format("^CF028,28"))
                            TextPrint.AppendLine(String.Format("^FO2,151^FD{0}^FS", ObatName))

                            TextPrint.AppendLine(String.Format("^CF022,22"))
                            ' Here ketaturan is at y=171 and aturanLain at y=191, so OBAT LUAR at
                            ' y=191 shares the aturanLain row. The doctor line at y=231 leaves a
                            ' forty-dot gap after the instructions.
                            TextPrint.AppendLine(String.Format("^FO2,171^FD{0}^FS", row("ketaturan")))
                            TextPrint.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("aturanLain")))
                            If isShowDoc Then
                                TextPrint.AppendLine(String.Format("^FO2,231^FD{0}^FS", NmDokter))
                            End If
                            TextPrint.AppendLine(String.Format("^CF026,26"))
                            TextPrint.AppendLine(String.Format("^FO400,191^FD{0}^FS", strObatluar))
                            TextPrint.AppendLine(String.Format("^XZ"))

                        End If
                    Next
                    ' If rows exist but none qualify, the StringBuilder is empty and the result is
                    ' an empty string.
                    StrPrint = TextPrint.ToString
                End If
            Else
                StrPrint = String.Empty
            End If
        End If
        Return StrPrint
    End Function

    ''' <summary>
    ''' Matches PrintEtiketObatRI in layout, with instructions at y=191 and 211. It reads
    ''' RawatDarurat.resepHd, RawatDarurat.Registrasi and RawatDarurat.resepDt, and adds no leading
    ''' blank line.
    ''' </summary>
    Private Function PrintEtiketObatRD(NoResep As String) As String
        Dim StrPrint As String = String.Empty
        Dim Resephd As New BussinessRules.RawatDarurat.resepHd
        Resephd.Noresep = NoResep

        If Resephd.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

            Dim dokter As New BussinessRules.Dokter
            Dim NmDokter As String = String.Empty
            dokter.Kode = Resephd.Dokter
            If dokter.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                NmDokter = String.Format("Dokter : {0}", dokter.Nama)
            End If

            Dim reg As New BussinessRules.RawatDarurat.Registrasi
            reg.NoReg = Resephd.Noreg

            If reg.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                Dim Pasien As New BussinessRules.Pasien
                ' This registration class exposes the patient key as NoRM, copied into the
                ' patient's Norm before the lookup.
                Pasien.Norm = reg.NoRM
                Pasien.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                Dim resepDt As New BussinessRules.RawatDarurat.resepDt
                resepDt.Noresep = NoResep
                Dim apoteker As String = DRAVANIX.Common.Methods.GetSettingParameter("kabagfm", "FM_")
                Dim NoSIPA As String = DRAVANIX.Common.Methods.GetSettingParameter("NoSIPA", "FM_")
                Dim Signature As New DataTable
                Dim rs As New DRAVANIX.Common.BussinessRules.datars
                rs.SelectOne(Nothing)

                Dim dt As New DataTable
                Dim isDrug As Boolean = True
                Dim isShowDoc As Boolean = (DRAVANIX.Common.Methods.GetSettingParameter("IsEtkShowDoc", "FM_").Trim = "1")
                ' As in the RJ builder, the detail query takes no status argument.
                dt = resepDt.SelectByNoResep()

                If dt.Rows.Count > 0 Then
                    Dim TextPrint As New StringBuilder

                    For Each row As DataRow In dt.Rows
                        If Methods.GetSettingParameter("IsEtkDrugOnly", "FM_").Trim = "1" Then
                            isDrug = row("kdgroup").ToString.Trim = "01"
                        Else
                            isDrug = True
                        End If

                        If isDrug And CBool(row("jenis") = True) Then
                            Dim strObatluar As String
                            If Not CBool(row("ObatDalam").ToString) Then
                                strObatluar = "OBAT LUAR"
                            Else
                                strObatluar = ""
                            End If

                            Dim ObatName As String = String.Empty
                            If row("compoundname").ToString = "" Then
                                ObatName = row("nmdesc1")
                            ElseIf row("compoundname").ToString <> "" Then
                                ObatName = row("compoundname")
                            End If
                            ObatName = String.Format("{0} ({1})", ObatName, row("hasiletiket").ToString)

                            TextPrint.Append(String.Format("^XA"))
                            TextPrint.AppendLine(String.Format("^LL260"))
                            TextPrint.AppendLine(String.Format("^PW600"))
                            TextPrint.AppendLine(String.Format("^LH2,1^MD10"))
                            TextPrint.AppendLine(String.Format("^CF018,20"))

                            TextPrint.AppendLine(String.Format("^FO2,21^FD{0}^FS", rs.nmrs.ToString.ToUpper))

                            TextPrint.AppendLine(String.Format("^FO340,21^FD{0}^FS", "No.Resep"))
                            TextPrint.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,21^FD{0}^FS", Resephd.Noresep.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                            TextPrint.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO102,41^FD{0}^FS", apoteker))

                            TextPrint.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.RM"))
                            TextPrint.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,41^FD{0}^FS", Pasien.Norm.Value.Trim))

                            TextPrint.AppendLine(String.Format("^FO2,61^FD{0}^FS", NoSIPA))

                            TextPrint.AppendLine(String.Format("^FO340,61^FD{0}^FS", "Tanggal"))
                            TextPrint.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                            TextPrint.AppendLine(String.Format("^FO430,61^FD{0}^FS", Resephd.Tglresep.Value.ToString("dd-MM-yyyy")))

                            TextPrint.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                            TextPrint.AppendLine(String.Format("^CF024,24"))
                            TextPrint.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", Pasien.Nama.Value.Trim, Pasien.JenisKelamin.Value.Trim))
                            TextPrint.AppendLine(String.Format("^CF028,28"))
                            TextPrint.AppendLine(String.Format("^FO2,151^FD{0}^FS", ObatName))

                            TextPrint.AppendLine(String.Format("^CF022,22"))
                            ' Same instruction rows as the RI builder, y=191 then y=211, so OBAT
                            ' LUAR shares the ketaturan row.
                            TextPrint.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("ketaturan")))
                            TextPrint.AppendLine(String.Format("^FO2,211^FD{0}^FS", row("aturanLain")))
                            If isShowDoc Then
                                TextPrint.AppendLine(String.Format("^FO2,231^FD{0}^FS", NmDokter))
                            End If
                            TextPrint.AppendLine(String.Format("^CF026,26"))
                            TextPrint.AppendLine(String.Format("^FO400,191^FD{0}^FS", strObatluar))
                            TextPrint.AppendLine(String.Format("^XZ"))

                        End If
                    Next
                    StrPrint = TextPrint.ToString
                End If
            Else
                StrPrint = String.Empty
            End If
        End If
        Return StrPrint
    End Function

    ''' <summary>
    ''' Reads resepBebasHd and resepBebasDt with no registration or patient lookup. Name and
    ''' JenisKelamin come from the header itself, and the No.RM row is left out, so the right column
    ''' at y=41 stays empty.
    ''' </summary>
    Private Function PrintEtiketObatBebas(NoResep As String) As String
        Dim StrPrint As String = String.Empty
        Dim Resephd As New BussinessRules.resepBebasHd
        Resephd.Noresep = NoResep

        If Resephd.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

            Dim NmDokter As String = String.Empty
            ' A non-blank Dokterluar is printed as is, without the "Dokter : " prefix. Only when
            ' it is blank is the Dokter code looked up, and a miss leaves NmDokter empty.
            If Not Resephd.Dokterluar.Value.ToString.Trim = String.Empty Then
                NmDokter = CStr(Resephd.Dokterluar)
            Else
                Dim dokter As New BussinessRules.Dokter
                dokter.Kode = Resephd.Dokter
                If dokter.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    NmDokter = String.Format("Dokter : {0}", dokter.Nama)
                End If
            End If

            Dim resepDt As New BussinessRules.resepBebasDt
            resepDt.Noresep = NoResep
            Dim apoteker As String = DRAVANIX.Common.Methods.GetSettingParameter("kabagfm", "FM_")
            Dim NoSIPA As String = DRAVANIX.Common.Methods.GetSettingParameter("NoSIPA", "FM_")
            Dim Signature As New DataTable
            Dim rs As New DRAVANIX.Common.BussinessRules.datars
            rs.SelectOne(Nothing)

            Dim dt As New DataTable
            Dim isDrug As Boolean = True
            Dim isShowDoc As Boolean = (DRAVANIX.Common.Methods.GetSettingParameter("IsEtkShowDoc", "FM_").Trim = "1")
            ' With no registration step, the only early exits are a missing header or a detail
            ' query with zero rows.
            dt = resepDt.SelectByNoResep()

            If dt.Rows.Count > 0 Then
                Dim TextPrint As New StringBuilder
                For Each row As DataRow In dt.Rows
                    If Methods.GetSettingParameter("IsEtkDrugOnly", "FM_").Trim = "1" Then
                        isDrug = row("kdgroup").ToString.Trim = "01"
                    Else
                        isDrug = True
                    End If

                    If isDrug And CBool(row("jenis") = True) Then
                        Dim strObatluar As String
                        If Not CBool(row("ObatDalam").ToString) Then
                            strObatluar = "OBAT LUAR"
                        Else
                            strObatluar = ""
                        End If

                        Dim ObatName As String = String.Empty
                        If row("compoundname").ToString = "" Then
                            ObatName = row("nmdesc1")
                        ElseIf row("compoundname").ToString <> "" Then
                            ObatName = row("compoundname")
                        End If
                        ObatName = String.Format("{0} ({1})", ObatName, row("hasiletiket").ToString)

                        TextPrint.Append(String.Format("^XA"))
                        TextPrint.AppendLine(String.Format("^LL260"))
                        TextPrint.AppendLine(String.Format("^PW600"))
                        TextPrint.AppendLine(String.Format("^LH2,1^MD10"))
                        TextPrint.AppendLine(String.Format("^CF018,20"))

                        TextPrint.AppendLine(String.Format("^FO2,21^FD{0}^FS", rs.nmrs.ToString.ToUpper))

                        TextPrint.AppendLine(String.Format("^FO340,21^FD{0}^FS", "No.Resep"))
                        TextPrint.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                        TextPrint.AppendLine(String.Format("^FO430,21^FD{0}^FS", Resephd.Noresep.Value.Trim))

                        TextPrint.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                        TextPrint.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                        TextPrint.AppendLine(String.Format("^FO102,41^FD{0}^FS", apoteker))

                        ' No.RM is not printed in this builder, so only NoSIPA occupies row y=61
                        ' on the left, with the date on the right.
                        TextPrint.AppendLine(String.Format("^FO2,61^FD{0}^FS", NoSIPA))

                        TextPrint.AppendLine(String.Format("^FO340,61^FD{0}^FS", "Tanggal"))
                        TextPrint.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                        TextPrint.AppendLine(String.Format("^FO430,61^FD{0}^FS", Resephd.Tglresep.Value.ToString("dd-MM-yyyy")))

                        TextPrint.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                        TextPrint.AppendLine(String.Format("^CF024,24"))

                        ' When the header name is empty, the patient line is skipped and y=111
                        ' stays blank. Otherwise the trimmed header name and JenisKelamin print in
                        ' the same "Pro: name  (value)" format as the other builders.
                        If Resephd.Nama = "" Then
                        Else
                            TextPrint.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", Resephd.Nama.Value.Trim, Resephd.JenisKelamin.Value.Trim))
                        End If

                        TextPrint.AppendLine(String.Format("^CF028,28"))
                        TextPrint.AppendLine(String.Format("^FO2,151^FD{0}^FS", ObatName))

                        TextPrint.AppendLine(String.Format("^CF022,22"))
                        TextPrint.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("ketaturan")))
                        TextPrint.AppendLine(String.Format("^FO2,211^FD{0}^FS", row("aturanLain")))
                        If isShowDoc Then
                            TextPrint.AppendLine(String.Format("^FO2,231^FD{0}^FS", NmDokter))
                        End If
                        TextPrint.AppendLine(String.Format("^CF026,26"))
                        TextPrint.AppendLine(String.Format("^FO400,191^FD{0}^FS", strObatluar))
                        TextPrint.AppendLine(String.Format("^XZ"))

                    End If
                Next
                ' If rows exist but none qualify, the StringBuilder is empty and an empty string
                ' is returned.
                StrPrint = TextPrint.ToString
            End If
        Else
            ' This Else belongs to the header lookup; a prescription number with no current header
            ' yields an empty string.
            StrPrint = String.Empty
        End If

        Return StrPrint
    End Function
End Class
End Namespace
