' Prints prescription labels for an emergency-department prescription as raw label-printer
' commands. GenerateEtiket reads the printer name from stdfield and asks Printetiket for the label
' text. Printetiket loads the prescription header, its registration, the patient, the hospital
' data and the prescription lines, then emits one label block per line. The blocks are joined into
' one string, which is sent to the printer as a single document.
Imports System.Data.SqlClient
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports System.Text
Imports DRAVANIX.BussinessRules.RawatDarurat

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
    Public Class PrintOtomatis
        ''' <summary>
        ''' Created in the constructor from HisConfiguration.ConnectionString. It is released
        ''' through dispose.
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
        ''' Call this at most once. isCloseConnectionDatabase sets sqlCon to Nothing, and a second
        ''' call would read sqlCon.State on Nothing.
        ''' </summary>
        Public Sub dispose()
            isCloseConnectionDatabase()
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub isCloseConnectionDatabase()
            ' The connection is disposed only when it is open. In every case the field is cleared.
            If sqlCon.State = ConnectionState.Open Then sqlCon.Dispose()
            sqlCon = Nothing
        End Sub

#Region " Settings "


#End Region

#Region "Command "
        ''' <summary>
        ''' Returns the concatenated label text when the header, the registration and at least one
        ''' line are found. It returns String.Empty when the registration is missing, and Nothing
        ''' when the header is missing or the prescription has no lines. GenerateEtiket treats only
        ''' Nothing as failure.
        ''' </summary>
        Private Function Printetiket(ByVal NoResep As String) As String

            Dim oClass As New RawatDarurat.resepHd
            oClass.Noresep = NoResep
            ' SelectOne loads the header; Noreg and Tglresep are read from it afterwards.
            If oClass.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                Dim oReg As New RawatDarurat.Registrasi
                oReg.NoReg = oClass.Noreg
                If oReg.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                    Dim oPasien As New DRAVANIX.BussinessRules.Pasien
                    oPasien.Norm = oReg.NoRM
                    oPasien.SelectOne(DRAVANIXRecStatus.CurrentRecord)
                    Dim ohdrDT As New RawatDarurat.resepDt
                    ohdrDT.Noresep = NoResep

                    Dim dokterPTR As String
                    ' Pharmacist name, read from setting "kabagfm" with prefix "FM_" and printed
                    ' on the Apoteker line.
                    Dim nmApoteker As String = Common.Methods.GetSettingParameter("kabagfm", "FM_")
                    Dim oDT As New DataTable()

                    Dim oRs As New Common.BussinessRules.datars()
                    ' Hospital data, whose nmrs is printed in upper case at the top left of every
                    ' label.
                    oRs.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    Dim oObatDt As New DataTable
                    oObatDt = ohdrDT.SelectByNoResep

                    If oObatDt.Rows.Count > 0 Then
                        Dim mySB As New StringBuilder
                        For Each row As DataRow In oObatDt.Rows
                            ' The ObatDalam value must be text that CBool accepts, such as "True"
                            ' or "False". A false value prints "OBAT LUAR" at x=400, y=191.
                            If Not CBool(row("ObatDalam").ToString) Then
                                dokterPTR = "OBAT LUAR"
                            Else
                                dokterPTR = ""
                            End If
                            ' Each label is one ^XA ... ^XZ block. ^LL240 and ^PW600 set label
                            ' length and print width in dots, and ^CF sets the default font size.
                            mySB.Append(String.Format("^XA"))
                            mySB.AppendLine(String.Format("^LL240"))
                            mySB.AppendLine(String.Format("^PW600"))
                            mySB.AppendLine(String.Format("^LH2,1^MD10"))
                            mySB.AppendLine(String.Format("^CF018,20"))
                            ' Layout grid: the left column uses x=2 for the label, 92 for the
                            ' colon and 102 for the value. The right column uses 340, 420 and 430.
                            ' Rows sit at y=21, 41 and 61, with a rule at y=81.
                            mySB.AppendLine(String.Format("^FO2,21^FD{0}^FS", oRs.nmrs.ToString.ToUpper))
                            mySB.AppendLine(String.Format("^FO340,21^FD{0}^FS", "Tanggal"))
                            mySB.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                            mySB.AppendLine(String.Format("^FO430,21^FD{0}^FS", oClass.Tglresep.Value.ToString("dd-MM-yyyy")))
                            mySB.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                            mySB.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                            mySB.AppendLine(String.Format("^FO102,41^FD{0}^FS", nmApoteker))
                            mySB.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.Resep"))
                            mySB.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                            mySB.AppendLine(String.Format("^FO430,41^FD{0}^FS", oClass.Noresep.Value.Trim))
                            mySB.AppendLine(String.Format("^FO2,61^FD{0}^FS", "SIPA"))
                            mySB.AppendLine(String.Format("^FO92,61^FD{0}^FS", ":"))
                            mySB.AppendLine(String.Format("^FO102,61^FD{0}^FS", "123.456.7890"))
                            mySB.AppendLine(String.Format("^FO340,61^FD{0}^FS", "No.RM"))
                            mySB.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                            mySB.AppendLine(String.Format("^FO430,61^FD{0}^FS", oPasien.Norm.Value.Trim))
                            ' PadRight(70, "_"c) on a one-character string yields 70 underscores,
                            ' drawn as the separator line.
                            mySB.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                            mySB.AppendLine(String.Format("^CF024,24"))
                            ' The patient name and sex code use a larger 24-dot font. The next
                            ' line restores the 18/20 font for the age field.
                            mySB.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", oPasien.Nama.Value.Trim, oPasien.kdseks.Value.Trim))
                            mySB.AppendLine(String.Format("^CF018,20"))
                            mySB.AppendLine(String.Format("^FO340,111^FD{0}^FS", "Umur"))
                            mySB.AppendLine(String.Format("^FO420,111^FD{0}^FS", ":"))
                            ' Produces text like "3 thn 2 bln 10 hr" from the patient's year,
                            ' month and day age parts.
                            mySB.AppendLine(String.Format("^FO430,111^FD{0}^FS", String.Format("{0} thn {1} bln {2} hr", oPasien.UmurTahun.ToString.Trim, oPasien.UmurBulan.ToString.Trim, oPasien.UmurHari.ToString.Trim)))
                            mySB.AppendLine(String.Format("^CF028,28"))
                            ' The item description gets the largest font (28) at y=151. The dosage
                            ' instructions follow at y=191 and y=211 in size 22.
                            mySB.AppendLine(String.Format("^FO2,151^FD{0}^FS", row("nmdesc1")))
                            mySB.AppendLine(String.Format("^CF022,22"))
                            mySB.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("ketaturan")))
                            mySB.AppendLine(String.Format("^FO2,211^FD{0}^FS", row("aturanLain")))
                            mySB.AppendLine(String.Format("^CF026,26"))
                            mySB.AppendLine(String.Format("^FO400,191^FD{0}^FS", dokterPTR))
                            mySB.AppendLine(String.Format("^XZ"))
                        Next

                        ' All labels are returned as one string, so a single print job carries
                        ' every line of the prescription.
                        Return mySB.ToString()
                    Else
                    End If
                Else
                    Return String.Empty
                End If
            Else
            End If
            ' Reached when the header is not found or the prescription has no lines.
            Return Nothing
        End Function
#End Region

#Region "Implements"


        ''' <summary>
        ''' The printer name comes from stdfield DirectPrint/FMETIKET. Returns True when the labels
        ''' were sent to the printer, otherwise False.
        ''' </summary>
        Public Function GenerateEtiket(ByVal NoResep As String) As Boolean


            Dim oPrint As New DirectPrinting()
            Dim oStd As New BussinessRules.stdfield

            ' Printer name read from stdfield group DirectPrint, key FMETIKET, and passed to
            ' OpenPrinter.
            Dim s As String = oStd.GetValueStdfield("DirectPrint", "FMETIKET")

            Dim print As String = Printetiket(NoResep)


            Try
                ' Returning inside Try still runs Finally, so oStd is disposed on this path too.
                If print Is Nothing Then Return False
                ' The calls run in the order open, start document, send, end document, wrapping
                ' all labels in one document.
                oPrint.OpenPrinter(s)
                oPrint.StartDocPrinter()
                oPrint.Send(print.ToString())
                oPrint.EndDocPrinter()
                Return True
            Catch ex As Exception
                ' The exception is published and not rethrown, so the method falls through to
                ' Return False.
                ExceptionManager.Publish(ex)

            Finally
                oStd.Dispose()
            End Try

            Return False
        End Function

#End Region

    End Class
End Namespace
