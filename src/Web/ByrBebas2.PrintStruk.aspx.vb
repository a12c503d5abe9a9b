Imports System.Web.UI.WebControls
Imports System.Web
Imports DRAVANIX.BussinessRules


Namespace Web
Partial Public Class byrBebas2
    Inherits PageBase

#Region "Properties"
#End Region

    ''' <summary>
    ''' Escapes text for use inside a double-quoted VBScript string literal in the generated script
    ''' block. Nothing becomes an empty string. A quote is doubled. Each control character, &lt;,
    ''' &gt; or &amp; ends the literal, adds a ChrW call with its code, and reopens the literal. For
    ''' a&lt;b the result is a" &amp; ChrW(60) &amp; "b, so inside the caller's quotes the script
    ''' sees "a" &amp; ChrW(60) &amp; "b". Because &lt; and &gt; never appear literally, the text
    ''' cannot produce a closing script tag in the page.
    ''' </summary>
    Private Shared Function VbsText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In value
            If c = """"c Then
                sb.Append("""""")
            ElseIf AscW(c) < 32 OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c Then
                sb.Append(""" & ChrW(").Append(AscW(c)).Append(") & """)
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds a client-side VBScript block for the prescription. If a non-void payment exists, the
    ''' block prints a pharmacy receipt on a receipt printer and opens the cash drawer; otherwise it
    ''' shows a message box. The printing runs in the browser through a COM object, not on the
    ''' server.
    ''' </summary>
    Private Sub SubPrintStruk(ByVal NoResep As String)
        Dim oRuleByr As New BussinessRules.byrBebas 'ok
        Dim nobayar As String = ""

        oRuleByr.Noresep = Trim(NoResep) 'ok
        ' SelectNotVoid is expected to fill the rule object's properties as well as return rows.
        ' The reads below happen only when a row came back; otherwise nobayar stays empty and the
        ' message-box branch at the end is taken.
        Dim dtByr As DataTable = oRuleByr.SelectNotVoid() 'ok
        Dim bayar1 As Double = 0
        Dim bayar2 As Double = 0
        Dim bank1 As String = ""
        Dim namakartu1 As String = ""
        Dim bayar3 As Double = 0
        Dim bank2 As String = ""
        Dim namakartu2 As String = ""
        Dim bayar4 As Double = 0
        Dim bank3 As String = ""
        Dim namakartu3 As String = ""
        Dim bayar5 As Double = 0
        Dim bank4 As String = ""
        Dim namakartu4 As String = ""
        Dim diskon As Double = 0
        Dim jenis_trans As String = ""
        Dim kdperusahaan As String = ""
        Dim nmperusahaan As String = ""
        Dim kembali As Double = 0
        Dim nmrs As String
        Dim jam As String
        Dim tgl As String
        Dim oDataRS As DRAVANIX.Common.BussinessRules.datars


        ' All payment values are copied into locals before the rule object is disposed below.
        ' Bayar1 is cash, Bayar2 to Bayar4 are credit cards 1 to 3, Bayar5 is the debit card, and
        ' Selisih is printed as change.
        If dtByr.Rows.Count > 0 Then
            nobayar = Trim(oRuleByr.NoBayar.Value) 'ok
            tgl = Format(oRuleByr.Lupdate.Value, "dd-MM-yyyy")
            jam = Format(oRuleByr.Lupdate.Value, "HH:mm")
            bayar1 = CType(oRuleByr.Bayar1.Value, Double)  'ok
            bayar2 = CType(oRuleByr.Bayar2.Value, Double)  'ok
            bank1 = Trim(oRuleByr.Bank1.Value)  'ok
            namakartu1 = Trim(oRuleByr.Nokartu1.Value)  'ok
            bayar3 = CType(oRuleByr.Bayar3.Value, Double)  'ok
            bank2 = Trim(oRuleByr.Bank2.Value)  'ok
            namakartu2 = Trim(oRuleByr.Nokartu2.Value)  'ok
            bayar4 = CType(oRuleByr.Bayar4.Value, Double)  'ok
            bank3 = Trim(oRuleByr.Bank3.Value)  'ok
            namakartu3 = Trim(oRuleByr.Nokartu3.Value)  'ok
            bayar5 = CType(oRuleByr.Bayar5.Value, Double)  'ok
            bank4 = Trim(oRuleByr.Bank4.Value)  'ok
            namakartu4 = Trim(oRuleByr.Nokartu4.Value)  'ok
            diskon = CType(oRuleByr.Diskon.Value, Double)  'ok
            jenis_trans = Trim(oRuleByr.Kdtrans.Value)    'ok
            kdperusahaan = Trim(oRuleByr.kdperusahaan.Value)
            nmperusahaan = Trim(oRuleByr.NmPerusahaan.Value)    'ok
            kembali = CType(oRuleByr.Selisih.Value, Double)    'ok
        End If
        oRuleByr.Dispose()
        oRuleByr = Nothing

        ' The nmrs value printed in the header is read straight from a new datars instance; no
        ' select is made on it here.
        oDataRS = New DRAVANIX.Common.BussinessRules.datars
        With oDataRS
            nmrs = .nmrs.Value.Trim
        End With

        Dim s As New System.Text.StringBuilder
        s.Append(Environment.NewLine + "<script language=vbscript> " + Environment.NewLine)

        ' The receipt is printed only if the payment's receipt number is non-blank after trimming.
        If Len(Trim(nobayar)) > 0 Then
            s.Append("Dim noresep" + Environment.NewLine)
            s.Append("Dim tgl" + Environment.NewLine)
            ' The prescription number is stored in a script variable and printed by concatenation,
            ' so it goes through VbsText like the other free text. Date and time are not escaped
            ' because they come from fixed numeric formats.
            s.Append("noresep = """ & VbsText(Trim(NoResep)) & """" + Environment.NewLine)
            'Membuat Objek
            s.Append("Dim obj" + Environment.NewLine)
            ' CreateObject runs on the client, so the COM component must be registered on the
            ' machine that opens the page. Font size and font name come from configuration.
            s.Append("Set obj = CreateObject(""QTLIB.TMU200"")" + Environment.NewLine)
            s.Append("obj.SetupPrinter """ & Trim(DRAVANIX.Common.HisConfiguration.SetVar_FontSize) & """, """ & Trim(DRAVANIX.Common.HisConfiguration.SetVar_Fontname) & """" & Environment.NewLine)
            s.Append("obj.PrintString ""             A P O T I K""" + Environment.NewLine)

            s.Append("obj.PrintString ""        " & VbsText(RTrim(nmrs)) & """" + Environment.NewLine)
            s.Append("obj.PrintString "" """ + Environment.NewLine)
            s.Append(Environment.NewLine)
            s.Append("obj.PrintString ""NoBukti : "" + noresep" + Environment.NewLine)
            s.Append("obj.PrintString ""Tanggal : " & tgl & " - " & jam & """" + Environment.NewLine)
            s.Append("obj.PrintString "" """ + Environment.NewLine)
            s.Append(Environment.NewLine)
            s.Append("obj.PrintString ""                              Harga (Rp)""" + Environment.NewLine)
            s.Append("obj.PrintString ""----------------------------------------""" + Environment.NewLine)

            Dim nmBarang As String = ""
            Dim Qty As Double = 0
            Dim Total As Double = 0
            Dim Jumlah As Double = 0
            Dim Kekuatan As Double = 0
            Dim HargaSat As Double = 0

            Dim grandJumlah As Double = 0
            Dim Diskon2 As Double = 0

            Dim oRuleRSRIDT As New BussinessRules.ResepRiDt
            Dim dt As DataTable
            Dim dr() As DataRow
            Dim i As Integer
            s.Append("Dim qty" + Environment.NewLine)
            s.Append("Dim jumlah" + Environment.NewLine)
            s.Append("Dim nmbarang" + Environment.NewLine)
            s.Append("Dim keterangan" + Environment.NewLine)

            'Obat-obatan
            With oRuleRSRIDT
                .Noresep = Trim(NoResep)
                dt = .SelectByNoResep_ForStruk(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End With
            oRuleRSRIDT.Dispose()
            oRuleRSRIDT = Nothing

            ' Select with no filter returns every row of the detail table in table order.
            dr = dt.Select()

            If dr.Length > 0 Then
                ' Each item line is built in script variables: the quantity padded to 3
                ' characters, a space, the name padded or cut to 24 characters, a space, and the
                ' amount column. grandJumlah sums the amounts for the total lines.
                For i = 1 To dr.Length
                    nmBarang = Trim(dr(i - 1)("nmdesc1"))
                    Qty = dr(i - 1)("qtyditagih")
                    Jumlah = dr(i - 1)("jumlah")
                    grandJumlah += Jumlah

                    ' FixedLengthString pads shorter values with spaces and truncates longer ones.
                    ' A 30-character item name therefore keeps only its first 24 characters, which
                    ' keeps the columns aligned under the 40-dash rule.
                    Dim x2 As New Compatibility.VB6.FixedLengthString(3)
                    Dim x3 As New Compatibility.VB6.FixedLengthString(24)

                    x2.Value = CommonFunction.NumberAlignment(Qty, 3)
                    x3.Value = nmBarang
                    s.Append("qty = """ & x2.ToString & """" + Environment.NewLine)
                    s.Append("jumlah = """ & CommonFunction.NumberAlignment(Jumlah, 10) & """" + Environment.NewLine)
                    s.Append("nmbarang = """ & VbsText(x3.ToString) & """" + Environment.NewLine)
                    ' VBScript names are case-insensitive, so nmBarang here reads the nmbarang
                    ' variable assigned just above.
                    s.Append("keterangan = qty + "" "" +  nmBarang  + "" "" + jumlah " + Environment.NewLine)
                    s.Append("obj.PrintString CStr(keterangan)" + Environment.NewLine)
                Next
            End If

            'Grand Total
            s.Append("obj.PrintString ""----------------------------------------""" + Environment.NewLine)
            ' The item total is printed twice: once under the item list and once at the head of
            ' the payment summary.
            s.Append("obj.PrintString ""    Total                    " & CommonFunction.NumberAlignment(grandJumlah, 10) & """" + Environment.NewLine)
            s.Append("obj.PrintString ""----------------------------------------""" + Environment.NewLine)
            s.Append("obj.PrintString ""                    Total  : " & CommonFunction.NumberAlignment(grandJumlah, 10) & """" + Environment.NewLine)

            ' A payment with a company code is printed as a receivable. The cash field is labelled
            ' Piutang and followed by the company name, and the card, discount and change lines
            ' are left out.
            If Len(Trim(kdperusahaan)) > 0 Then
                s.Append("obj.PrintString ""                  Piutang  : " & CommonFunction.NumberAlignment(bayar1, 10) & """" + Environment.NewLine)
                s.Append("obj.PrintString ""Perusahaan          : " & VbsText(Trim(nmperusahaan)) & """" + Environment.NewLine)
            Else
                ' Otherwise each tender is printed only when its amount is above zero, so zero and
                ' negative amounts are skipped. For example, cash of 50,000 with card 1 at 0
                ' prints only the Cash line.
                If bayar1 > 0 Then
                    s.Append("obj.PrintString ""                     Cash  : " & CommonFunction.NumberAlignment(bayar1, 10) & """" + Environment.NewLine)
                End If
                If bayar2 > 0 Then
                    s.Append("obj.PrintString ""           Kartu Kredit 1  : " & CommonFunction.NumberAlignment(bayar2, 10) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Bank Penerbit Kartu : " & VbsText(Trim(bank1)) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Nomor Kartu         : " & VbsText(Trim(namakartu1)) & """" + Environment.NewLine)
                End If
                If bayar3 > 0 Then
                    s.Append("obj.PrintString ""           Kartu Kredit 2  : " & CommonFunction.NumberAlignment(bayar3, 10) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Bank Penerbit Kartu : " & VbsText(Trim(bank2)) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Nomor Kartu         : " & VbsText(Trim(namakartu2)) & """" + Environment.NewLine)
                End If
                If bayar4 > 0 Then
                    s.Append("obj.PrintString ""           Kartu Kredit 3  : " & CommonFunction.NumberAlignment(bayar4, 10) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Bank Penerbit Kartu : " & VbsText(Trim(bank3)) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Nomor Kartu         : " & VbsText(Trim(namakartu3)) & """" + Environment.NewLine)
                End If
                If bayar5 > 0 Then
                    s.Append("obj.PrintString ""               Debit Card  : " & CommonFunction.NumberAlignment(bayar5, 10) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Bank Penerbit Kartu : " & VbsText(Trim(bank4)) & """" + Environment.NewLine)
                    s.Append("obj.PrintString ""Nomor Kartu         : " & VbsText(Trim(namakartu4)) & """" + Environment.NewLine)
                End If

                If diskon > 0 Then
                    s.Append("obj.PrintString ""                   Diskon  : " & CommonFunction.NumberAlignment(diskon, 10) & """" + Environment.NewLine)
                End If
                If kembali > 0 Then
                    s.Append("obj.PrintString ""                  Kembali  : " & CommonFunction.NumberAlignment(kembali, 10) & """" + Environment.NewLine)
                End If
            End If
            s.Append("obj.PrintString "" """ + Environment.NewLine)
            s.Append(Environment.NewLine)
            s.Append("obj.PrintString ""        **** Terima Kasih ****""" + Environment.NewLine)
            s.Append("obj.PrintString ""          Semoga Lekas Sembuh""" + Environment.NewLine)
            s.Append("obj.PrintString "" """ + Environment.NewLine)
            s.Append(Environment.NewLine)
            ' The drawer is opened only on the printing path, after the closing lines.
            s.Append("obj.openCashDrawer " + Environment.NewLine)
        Else
            ' Reached when no non-void payment was found or when its receipt number is blank.
            s.Append("msgbox ""Tidak ada NoBayar untuk NoResep ini""" + Environment.NewLine)
        End If

        s.Append("</script>")
        ' The block is registered under a fixed key, so only the first block registered as
        ' printbukti on a page is emitted. The script runs when the browser parses the page.
        Page.RegisterClientScriptBlock("printbukti", s.ToString)
    End Sub

    ''' <summary>
    ''' Writes a printer control sequence to a fixed file on the server, sends that file to a
    ''' network printer share with the Windows print command, and beeps. All of this happens on the
    ''' web server, and Shell returns without waiting for the print command to finish.
    ''' </summary>
    Private Sub lBtnRePrintKwitansiDet_ServerClick()
        Dim FreeFileNo As Integer
        FreeFileNo = FreeFile()
        FileOpen(FreeFileNo, "c:\test\escapes.txt", OpenMode.Output)
        PrintLine(FreeFileNo, Chr(27) & "p" & Chr(0) & Chr(25) & Chr(250))
        FileClose(FreeFileNo)

        Shell("print /d:\\192.168.0.23\epsontm- c:\test\escapes.txt", AppWinStyle.NormalFocus)

        Beep()

    End Sub

    ''' <summary>
    ''' Assigns a free voucher only when both the discount box and the voucher-payment box are zero
    ''' or non-numeric. _Save calls this after inserting a new payment.
    ''' </summary>
    Private Sub GetAndUpdateGratisVoucher()
        If CDec(IIf(IsNumeric(txtDiskon.Text), txtDiskon.Text, 0)) = 0 And CDec(IIf(IsNumeric(txtTotalBayarVoucher.Text), txtTotalBayarVoucher.Text, 0)) = 0 Then
            Dim oRuleByr As New BussinessRules.byrBebas

            oRuleByr.Noresep = txtNoResep.Text
            ' The voucher is looked up by prescription number and shown formatted to two decimals.
            ' The stored amount is parsed back from that text, so it carries the same rounding,
            ' and the update is keyed by receipt number.
            txtGratisVoucher.Text = Format(oRuleByr.GetVoucher().Value, "#,##0.00")
            oRuleByr.NoBayar = txtNobayar.Text.Trim
            oRuleByr.gratisvoucher = New System.Data.SqlTypes.SqlMoney(CDec(txtGratisVoucher.Text.Trim))
            oRuleByr.UpdateGratisVoucher()

            oRuleByr.Dispose()
            oRuleByr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Opens report 89038 for the receipt number with the Ind language parameter. The English
    ''' handler below differs only in passing Eng. Whatever UrlPrintPreview returns is written
    ''' straight into the response.
    ''' </summary>
    Private Sub lBtnRePrintKwitansiDet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lBtnRePrintKwitansiDet.Click
        Dim dravanix As DRAVANIX.Common.BussinessRules.MyReport = New DRAVANIX.Common.BussinessRules.MyReport
        With dravanix
            .ReportCode = "89038"
            .AddParameters(txtNobayar.Text.Trim, False)
            .AddParameters("Ind", False)
            Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
        End With
        dravanix.Dispose()
        dravanix = Nothing
    End Sub

    Private Sub lBtnRePrintKwitansiDetE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lBtnRePrintKwitansiDetE.Click
        Dim dravanix As DRAVANIX.Common.BussinessRules.MyReport = New DRAVANIX.Common.BussinessRules.MyReport
        With dravanix
            .ReportCode = "89038"
            .AddParameters(txtNobayar.Text.Trim, False)
            .AddParameters("Eng", False)
            Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
        End With
        dravanix.Dispose()
        dravanix = Nothing
    End Sub

    ''' <summary>
    ''' Fills the label with the institution name for the code typed in the box, or clears it when
    ''' no current record matches. A blank code is looked up like any other.
    ''' </summary>
    Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As Label)

        Dim myRule As New BussinessRules.Instansi
        With myRule
            .Kdinstansi = Trim(txt.Text)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lbl.Text = Trim(.Nminstansi.Value)
            Else
                lbl.Text = String.Empty
            End If
        End With
        myRule.Dispose()
        myRule = Nothing
    End Sub

    ''' <summary>
    ''' Switches between the main data panel and the receivable confirmation panel, and always hides
    ''' the void panel. Passing False brings the data panel back.
    ''' </summary>
    Private Sub _ShowKonfirmasiPiutang(Optional ByVal mode As Boolean = True)
        Call CommonFunction.ShowPanel(pnlData, Not mode)
        Call CommonFunction.ShowPanel(pnlKonfirmasiPiutang, mode)
        Call CommonFunction.ShowPanel(pnlVoid, False)
    End Sub

    ''' <summary>
    ''' Does the same switch for the void confirmation panel, which _Batal uses when a prescription
    ''' has several payments. The receivable panel is always hidden.
    ''' </summary>
    Private Sub _ShowKonfirmasiVoid(Optional ByVal mode As Boolean = True)
        Call CommonFunction.ShowPanel(pnlData, Not mode)
        Call CommonFunction.ShowPanel(pnlKonfirmasiPiutang, False)
        Call CommonFunction.ShowPanel(pnlVoid, mode)
    End Sub

End Class
End Namespace
