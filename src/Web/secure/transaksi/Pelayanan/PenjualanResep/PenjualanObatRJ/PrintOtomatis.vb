' Builds label-printer command text for every detail line of a prescription and sends it raw to a
' configured printer. GenerateEtiket reads the printer name from a standard-field setting and asks
' Printetiket for the text. It then opens the printer, starts a document, sends the text and ends
' the document. Printetiket follows the prescription header to its registration and then to the
' patient, emitting one ^XA…^XZ label per detail row. The constructor creates a SQL connection
' that dispose releases.
Imports DRAVANIX.Common
Imports DRAVANIX.Common.DirectPrinting
Imports DRAVANIX.BussinessRules
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Text

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
    Public Class PrintOtomatis
        Protected sqlCon As SqlConnection
        Protected strCon As String
        Sub New()
            InitClass()
        End Sub

        Private Sub InitClass()
            sqlCon = New System.Data.SqlClient.SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
        End Sub

        Sub dispose()
            isCloseConnectionDatabase()
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' The connection is disposed only when it is open, but the reference is cleared either
        ''' way. Being Overridable, subclasses can change how it closes.
        ''' </summary>
        Protected Overridable Sub isCloseConnectionDatabase()
            If sqlCon.State = ConnectionState.Open Then
                sqlCon.Dispose()
            End If
            sqlCon = Nothing
        End Sub
        ''' <summary>
        ''' Returns String.Empty only when the header exists but its registration does not. A
        ''' missing header or an empty detail table reaches End Function without a Return, so the
        ''' result is Nothing.
        ''' </summary>
        Private Function Printetiket(ByVal NoResep As String) As String
            Dim oresephd As New BussinessRules.resepHd
            oresephd.Noresep = NoResep
            If oresephd.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim oRegis As New BussinessRules.Registrasi
                oRegis.noreg = oresephd.Noreg
                If oRegis.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Dim opasien As New BussinessRules.Pasien
                    opasien.Norm = oRegis.Norm
                    opasien.SelectOne(DRAVANIXRecStatus.CurrentRecord)
                    Dim oresepdt As New BussinessRules.resepDt
                    oresepdt.Noresep = NoResep
                    ' The value of the "kabagfm" setting under the "FM_" group is printed on the
                    ' Apoteker line of every label.
                    Dim kabagAP As String = Methods.GetSettingParameter("kabagfm", "FM_")
                    Dim obatdalam As String
                    Dim DataTable As New DataTable
                    Dim dtRs As New DRAVANIX.Common.BussinessRules.datars
                    ' Loads the record whose nmrs is printed upper-cased as the label heading.
                    dtRs.SelectOne()
                    Dim oTable As New DataTable
                    oTable = oresepdt.SelectByNoResep()
                    If oTable.Rows.Count > 0 Then
                        Dim sbCetak As New StringBuilder
                        For Each orow As DataRow In oTable.Rows
                            ' ObatDalam is read as text and passed to CBool, so it must hold a
                            ' Boolean-convertible value such as "True". False prints the "OBAT
                            ' LUAR" marker, while True prints an empty field.
                            If Not CBool(orow.Item("ObatDalam").ToString()) Then
                                obatdalam = "OBAT LUAR"
                            Else
                                obatdalam = ""
                            End If

                            ' Append without a newline puts ^XA and ^LL240 on one line; the
                            ' commands are delimited by their carets, not by line breaks.
                            sbCetak.Append(String.Format("^XA"))
                            ' Label length is 240 dots and print width 600, with the label home at
                            ' 2,1 and darkness setting 10.
                            sbCetak.AppendLine(String.Format("^LL240"))
                            sbCetak.AppendLine(String.Format("^PW600"))
                            sbCetak.AppendLine(String.Format("^LH2,1^MD10"))
                            ' Default font 0 at height 18 and width 20 is used for the header
                            ' block.
                            sbCetak.AppendLine(String.Format("^CF018,20"))
                            ' The header has two columns, each a label, a colon and a value. On
                            ' the left these sit at x 2, 92 and 102, and on the right at x 340,
                            ' 420 and 430. Rows step by 20 dots, at y 21, 41 and 61.
                            sbCetak.AppendLine(String.Format("^FO2,21^FD{0}^FS", dtRs.nmrs.ToString.ToUpper))
                            sbCetak.AppendLine(String.Format("^FO340,21^FD{0}^FS", "Tanggal"))
                            sbCetak.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                            sbCetak.AppendLine(String.Format("^FO430,21^FD{0}^FS", oresephd.Tglresep.Value.ToString("dd-MM-yyyy")))
                            sbCetak.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                            sbCetak.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                            sbCetak.AppendLine(String.Format("^FO102,41^FD{0}^FS", kabagAP))
                            sbCetak.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.Resep"))
                            sbCetak.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                            sbCetak.AppendLine(String.Format("^FO430,41^FD{0}^FS", oresephd.Noresep.Value.Trim))
                            sbCetak.AppendLine(String.Format("^FO2,61^FD{0}^FS", "SIPA"))
                            sbCetak.AppendLine(String.Format("^FO92,61^FD{0}^FS", ":"))
                            sbCetak.AppendLine(String.Format("^FO102,61^FD{0}^FS", "123.456.7890"))
                            sbCetak.AppendLine(String.Format("^FO340,61^FD{0}^FS", "No.RM"))
                            sbCetak.AppendLine(String.Format("^FO420,61^FD{0}^FS", ":"))
                            sbCetak.AppendLine(String.Format("^FO430,61^FD{0}^FS", opasien.Norm.Value.Trim))
                            ' Seventy underscores at y 81 draw the separator rule under the
                            ' header.
                            sbCetak.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))
                            ' The patient name and sex code use the larger 24×24 font; the font
                            ' returns to 18×20 for the age field on the same row.
                            sbCetak.AppendLine(String.Format("^CF024,24"))
                            sbCetak.AppendLine(String.Format("^FO2,111^FD{0}: {1}  ({2})^FS", "Pro", opasien.Nama.Value.Trim, opasien.kdseks.Value.Trim))
                            sbCetak.AppendLine(String.Format("^CF018,20"))
                            sbCetak.AppendLine(String.Format("^FO340,111^FD{0}^FS", "Umur"))
                            sbCetak.AppendLine(String.Format("^FO420,111^FD{0}^FS", ":"))
                            ' Age appears as, for example, "5 thn 2 bln 10 hr" from the patient's
                            ' year, month and day parts.
                            sbCetak.AppendLine(String.Format("^FO430,111^FD{0}^FS", String.Format("{0} thn {1} bln {2} hr", opasien.UmurTahun.ToString().Trim, opasien.UmurBulan.ToString().Trim, opasien.UmurHari.ToString().Trim)))
                            sbCetak.AppendLine(String.Format("^CF028,28"))
                            ' The drug name uses the largest font, 28, at y 151. The usage
                            ' instructions follow at y 191 and 211.
                            sbCetak.AppendLine(String.Format("^FO2,151^FD{0}^FS", orow.Item("nmdesc1")))
                            sbCetak.AppendLine(String.Format("^CF022,22"))
                            sbCetak.AppendLine(String.Format("^FO2,191^FD{0}^FS", orow.Item("ketaturan")))
                            sbCetak.AppendLine(String.Format("^FO2,211^FD{0}^FS", orow.Item("aturanLain")))
                            sbCetak.AppendLine(String.Format("^CF026,26"))
                            ' The external-use marker shares y 191 with the first instruction line
                            ' but starts at x 400.
                            sbCetak.AppendLine(String.Format("^FO400,191^FD{0}^FS", obatdalam))
                            sbCetak.AppendLine(String.Format("^XZ"))
                        Next
                        ' All row labels are concatenated, so one Send prints every label of the
                        ' prescription.
                        Return sbCetak.ToString()

                    End If

                Else
                    Return String.Empty
                End If

            End If

        End Function

        Function GenerateEtiket(ByVal NoResep As String) As Boolean
            Dim oDirectPrinting As New DirectPrinting()
            Dim ostdField As BussinessRules.stdfield
            Dim namaPrinter As String
            Dim stringEtiket As String
            Dim numbers As Byte
            ostdField = New BussinessRules.stdfield
            ' The printer name comes from the FMETIKET entry of the DirectPrint standard fields.
            namaPrinter = ostdField.GetValueStdfield("DirectPrint", "FMETIKET")
            stringEtiket = Printetiket(NoResep)
            ' If any printer call or the send throws, the exception is published and no Return
            ' runs, so the function returns False.
            Try
                oDirectPrinting.OpenPrinter(namaPrinter)
                oDirectPrinting.StartDocPrinter()
                oDirectPrinting.Send(stringEtiket.ToString)
                oDirectPrinting.EndDocPrinter()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                ' Runs on both success and failure, releasing the standard-field object used for
                ' the printer lookup.
                Call ostdField.Dispose()
            End Try
        End Function
    End Class

End Namespace
