' Builds raw label-printer command text for a prescription and sends it straight to a configured
' printer. GenerateEtiket reads the printer name and calls Printetiket. Printetiket looks up the
' prescription header, the hospital record and a pharmacist setting, then writes one label per
' detail row into a single string. That string goes to DirectPrinting as one document, so every
' label of the prescription prints in one job.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Text
Imports System.Drawing.Printing
Imports System.Drawing

Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
    Public Class PrintOtomatis


#Region " Class Member Declarations "

        Protected sqlCon As SqlConnection
        Protected strCon As String

#End Region

#Region "Initialisasi"

        Public Sub New()
            Call InitClass()
        End Sub

        Private Sub InitClass()
            sqlCon = New SqlConnection(HisConfiguration.ConnectionString)
        End Sub

        Public Sub dispose()
            isCloseConnectionDatabase()

            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Disposes the connection only when it is open, but clears the field either way, so a
        ''' later call finds Nothing.
        ''' </summary>
        Protected Overridable Sub isCloseConnectionDatabase()
            If sqlCon.State = ConnectionState.Open Then
                sqlCon.Dispose()
            End If

            sqlCon = Nothing
        End Sub
#End Region

        ''' <summary>
        ''' Returns String.Empty when the header lookup finds no current record, Nothing when it
        ''' finds no detail rows, and otherwise the concatenated commands for all labels.
        ''' </summary>
        Private Function Printetiket(ByVal NoResep As String) As String
            Dim obj As New resepBebasHd
            obj.Noresep = NoResep

            If obj.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim objdt As New resepBebasDt
                objdt.Noresep = NoResep

                Dim obatdlm As String
                Dim Apot As String

                ' Read once before the loop because every label shows the same pharmacist name.
                Apot = Methods.GetSettingParameter("kabagfm", "FM_")
                Dim dtTable As New DataTable
                Dim rsAdm As New Common.BussinessRules.datars
                Call rsAdm.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)


                Dim dt As New DataTable
                dt = objdt.SelectByNoResep

                If dt.Rows.Count > 0 Then
                    Dim StringBuilder As New StringBuilder

                    For Each row As DataRow In dt.Rows

                        ' Rows whose ObatDalam value converts to False get the "OBAT LUAR" marker;
                        ' all other rows print a blank in that position.
                        If Not CBool(row.Item("ObatDalam").ToString) Then
                            obatdlm = "OBAT LUAR"
                        Else
                            obatdlm = ""
                        End If

                        ' Start of the label formatting
                        StringBuilder.Append(String.Format("^XA"))

                        ' Sets a label length of 210 dots and a print width of 600 dots; every ^FO
                        ' position below must stay inside these bounds.
                        StringBuilder.AppendLine(String.Format("^LL210"))
                        StringBuilder.AppendLine(String.Format("^PW600"))

                        StringBuilder.AppendLine(String.Format("^LH2,1^MD10"))

                        StringBuilder.AppendLine(String.Format("^CF018,20"))
                        StringBuilder.AppendLine(String.Format("^FO2,21^FD{0}^FS", rsAdm.nmrs.ToString.ToUpper))

                        StringBuilder.AppendLine(String.Format("^FO340,21^FD{0}^FS", "Tanggal"))
                        StringBuilder.AppendLine(String.Format("^FO420,21^FD{0}^FS", ":"))
                        StringBuilder.AppendLine(String.Format("^FO430,21^FD{0}^FS", obj.Tglresep.Value.ToString("dd-MM-yyyy")))

                        StringBuilder.AppendLine(String.Format("^FO2,41^FD{0}^FS", "Apoteker"))
                        StringBuilder.AppendLine(String.Format("^FO92,41^FD{0}^FS", ":"))
                        StringBuilder.AppendLine(String.Format("^FO102,41^FD{0}^FS", Apot))

                        StringBuilder.AppendLine(String.Format("^FO340,41^FD{0}^FS", "No.Resep"))
                        StringBuilder.AppendLine(String.Format("^FO420,41^FD{0}^FS", ":"))
                        StringBuilder.AppendLine(String.Format("^FO430,41^FD{0}^FS", obj.Noresep.Value.Trim))

                        StringBuilder.AppendLine(String.Format("^FO2,61^FD{0}^FS", "SIPA"))
                        StringBuilder.AppendLine(String.Format("^FO92,61^FD{0}^FS", ":"))
                        StringBuilder.AppendLine(String.Format("^FO102,61^FD{0}^FS", "123.456.7890"))
                        ' Seventy underscores at y=81 draw a rule that separates the header from
                        ' the item text.
                        StringBuilder.AppendLine(String.Format("^FO2,81^FD{0}^FS", "_".PadRight(70, "_"c)))


                        StringBuilder.AppendLine(String.Format("^CF028,28"))
                        ' The item line uses the largest font (28), and the usage lines below it
                        ' use font 22 at y=151 and y=171.
                        StringBuilder.AppendLine(String.Format("^FO2,111^FD{0}^FS", row("nmdesc1")))

                        StringBuilder.AppendLine(String.Format("^CF022,22")) ' FONT
                        StringBuilder.AppendLine(String.Format("^FO2,151^FD{0}^FS", row("ketaturan")))
                        StringBuilder.AppendLine(String.Format("^FO2,171^FD{0}^FS", row("aturanLain")))

                        StringBuilder.AppendLine(String.Format("^CF026,26")) ' FONT
                        StringBuilder.AppendLine(String.Format("^FO400,151^FD{0}^FS", obatdlm))

                        StringBuilder.AppendLine(String.Format("^XZ"))
                    Next
                    Return StringBuilder.ToString()
                Else
                    Return Nothing
                End If
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns False when no label was built or when printing throws. The exception is
        ''' published rather than rethrown.
        ''' </summary>
        Public Function GenerateEtiket(ByVal NoResep As String) As Boolean
            Dim dp As New DirectPrinting
            Dim st As New stdfield

            Dim EtiketPrinter As String = st.GetValueStdfield("DirectPrint", "FMETIKET")

            ' Called before the Try block, so any error raised while building the label goes to
            ' the caller rather than being published here.
            Dim print As String = Printetiket(NoResep)

            Try
                If print Is Nothing Then Return False
                ' The printer is opened, a document is started, the data is sent and the document
                ' is ended, in that order.
                dp.OpenPrinter(EtiketPrinter)
                dp.StartDocPrinter()
                dp.Send(print.ToString)
                dp.EndDocPrinter()
                Return True
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
                Return False
            Finally
                st.Dispose()
            End Try
        End Function

    End Class
End Namespace
