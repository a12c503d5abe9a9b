' Builds printer label commands for an inpatient prescription and sends them straight to a
' configured printer. GenerateEtiket reads the printer name, gets the command text from
' Printetiket, then opens the printer, starts a document, sends the text and ends the document.
' Printetiket goes from the prescription header to its registration, then the patient, then the
' detail rows, and emits one label per detail row. The connection fields are created on
' construction and released through dispose.
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
    Public Class PrintOtomatis
        Protected sqlCon As SqlClient.SqlConnection
        Protected strCon As String

        Public Sub New()
            InitClass()
        End Sub

        Private Sub InitClass()
            sqlCon = New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
        End Sub

        Public Sub dispose()
            isCloseConnectionDatabase()
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Disposes the connection only when it is open, but always sets the field to Nothing
        ''' afterwards.
        ''' </summary>
        Protected Overridable Sub isCloseConnectionDatabase()
            If Me.sqlCon.State = ConnectionState.Open Then
                Me.sqlCon.Dispose()
            End If
            sqlCon = Nothing
        End Sub

        ''' <summary>
        ''' Returns an empty string when the prescription header or its registration is not found,
        ''' or when the prescription has no detail rows. Otherwise it returns one label block per
        ''' detail row, each opened by ^XA and closed by ^XZ.
        ''' </summary>
        Private Function Printetiket(ByVal NoResep As String) As String
            Dim myReturn As String = String.Empty
            Dim ResepRiHd As New DRAVANIX.BussinessRules.ResepRiHd
            With ResepRiHd
                .Noresep = NoResep
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Dim Registrasi As New DRAVANIX.BussinessRules.RawatInap.Registrasi
                    With Registrasi
                        .Noreg = ResepRiHd.Noreg
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                            ' The patient lookup result is not checked, so the label uses whatever
                            ' values the Pasien object holds after SelectOne.
                            Dim Pasien As New DRAVANIX.BussinessRules.Pasien
                            With Pasien
                                .Norm = Registrasi.Norm
                                .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                            End With

                            Dim ResepRiDt As New DRAVANIX.BussinessRules.ResepRiDt
                            With ResepRiDt
                                .Noresep = NoResep


                                Dim ObatLuar As String
                                Dim kbag As String
                                ' The pharmacist name and the hospital record are read once,
                                ' before the loop, and then repeated on every label.
                                kbag = Methods.GetSettingParameter("kabagfm", "FM_")

                                Dim dt2 As New DataTable
                                Dim datars As New DRAVANIX.Common.BussinessRules.datars
                                datars.SelectOne()

                                Dim dt As New DataTable
                                dt = ResepRiDt.SelectByNoResep(DRAVANIXRecStatus.CurrentRecord)
                                If dt.Rows.Count > 0 Then

                                    Dim str As New StringBuilder
                                    For Each row As DataRow In dt.Rows

                                        ' When the ObatDalam value reads as false, the text OBAT
                                        ' LUAR is printed near the bottom right of the label.
                                        ' Otherwise that field prints empty.
                                        If row.Item("ObatDalam").ToString = False Then
                                            ObatLuar = "OBAT LUAR"
                                        Else
                                            ObatLuar = ""
                                        End If

                                        ' Each label is 240 dots long and 600 dots wide, with its
                                        ' origin shifted to 2,1 and darkness set to 10.
                                        str.Append(String.Format("^XA"))
                                        str.AppendLine(String.Format("^LL240"))
                                        str.AppendLine(String.Format("^PW600"))
                                        str.AppendLine(String.Format("^LH2,1^MD10"))

                                        ' ^CF0 sets font 0 with the height and width that follow.
                                        ' The header uses 18,20, and the patient name line
                                        ' switches to 24,24 and back.
                                        str.AppendLine(String.Format("^CF018,20"))
                                        ' The header rows sit at y 21, 41 and 61, 20 dots apart.
                                        ' Left-column labels start at x 2, with the colon at 92
                                        ' and the value at 102. Right-column labels start at x
                                        ' 340, with the colon at 420 and the value at 430.
                                        str.AppendLine(String.Format("^FO2,21^FD{0}^FS", datars.nmrs.ToString.ToUpper))
                                        str.AppendLine(String.Format("^FO340,21^FD{0}^FS", "Tanggal"))
                                        str.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                                        ' The prescription date prints as day-month-year, with
                                        ' two-digit day and month and a four-digit year, separated
                                        ' by hyphens.
                                        str.AppendLine(String.Format("^FO430,21^FD{0}^FS", ResepRiHd.Tglresep.Value.ToString("dd-MM-yyyy")))

                                        str.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                                        str.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                                        str.AppendLine(String.Format("^FO102,41^FD{0}^FS", kbag))
                                        str.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.Resep"))
                                        str.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                                        str.AppendLine(String.Format("^FO430,41^FD{0}^FS", ResepRiHd.Noresep.Value.Trim))

                                        str.AppendLine(String.Format("^FO2,61^FD{0}^FS", "SIPA"))
                                        str.AppendLine(String.Format("^FO92,61^FD{0}^FS", ":"))
                                        str.AppendLine(String.Format("^FO102,61^FD{0}^FS", "123.456.7890"))
                                        str.AppendLine(String.Format("^FO340,61^FD{0}^FS", "No.RM"))
                                        str.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                                        str.AppendLine(String.Format("^FO430,61^FD{0}^FS", Pasien.Norm.Value.Trim))

                                        ' A line of 70 underscores at y 81 separates the header
                                        ' from the patient and drug section.
                                        str.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))


                                        str.AppendLine(String.Format("^CF024,24"))

                                        ' The patient name and the kdseks value appear in
                                        ' parentheses after the Pro prefix, in the larger 24-dot
                                        ' font.
                                        str.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", Pasien.Nama.Value.Trim, Pasien.kdseks.Value.Trim))

                                        str.AppendLine(String.Format("^CF018,20"))

                                        str.AppendLine(String.Format("^FO340,111^FD{0}^FS", "Umur"))
                                        str.AppendLine(String.Format("^FO420,111^FD{0}^FS", ":"))
                                        ' Age is built from the patient's year, month and day
                                        ' parts. For example, 3, 2 and 10 print as "3 thn 2 bln 10
                                        ' hr".
                                        str.AppendLine(String.Format("^FO430,111^FD{0}^FS", String.Format("{0} thn {1} bln {2} hr", Pasien.UmurTahun.ToString.Trim, Pasien.UmurBulan.ToString.Trim, Pasien.UmurHari.ToString.Trim)))

                                        str.AppendLine(String.Format("^CF028,28"))

                                        ' The drug description from nmdesc1 is the largest text,
                                        ' at 28 dots and y 151. The usage rules from ketaturan and
                                        ' aturanLain follow at y 191 and 211 in 22-dot text.
                                        str.AppendLine(String.Format("^FO2,151^FD{0}^FS", row("nmdesc1")))
                                        str.AppendLine(String.Format("^CF022,22"))
                                        str.AppendLine(String.Format("^FO2,191^FD{0}^FS", row("ketaturan")))

                                        str.AppendLine(String.Format("^FO2,211^FD{0}^FS", row("aturanLain")))
                                        str.AppendLine(String.Format("^CF026,26"))
                                        str.AppendLine(String.Format("^FO400,191^FD{0}^FS", ObatLuar))
                                        ' ^XZ ends the label, so each detail row produces its own
                                        ' separate label.
                                        str.AppendLine(String.Format("^XZ"))
                                    Next

                                    myReturn = str.ToString()
                                Else

                                End If
                            End With
                        Else
                            myReturn = String.Empty
                        End If
                    End With
                Else

                End If
            End With
            Return myReturn
        End Function

        ''' <summary>
        ''' Returns True only after all four print calls succeed. If any of them throws, the
        ''' exception is published and the function returns the Boolean default, False.
        ''' </summary>
        Public Function GenerateEtiket(ByVal NoResep As String) As Boolean
            Dim objPrint As New DRAVANIX.Common.DirectPrinting
            Dim stdfield As New DRAVANIX.BussinessRules.stdfield
            Dim PrinterName As String
            ' The target printer name comes from the DirectPrint / FMETIKET standard field
            ' setting.
            PrinterName = stdfield.GetValueStdfield("DirectPrint", "FMETIKET")

            Dim printing As String
            ' The label text is built before the Try block, so it is produced before the printer
            ' is opened.
            printing = Printetiket(NoResep)


            Try
                objPrint.OpenPrinter(PrinterName)
                objPrint.StartDocPrinter()
                ' The text is sent even when it is empty, for example when the prescription was
                ' not found.
                objPrint.Send(printing.ToString)
                objPrint.EndDocPrinter()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' The stdfield object is disposed whether or not printing succeeded.
                stdfield.Dispose()
            End Try
        End Function
    End Class
End Namespace
