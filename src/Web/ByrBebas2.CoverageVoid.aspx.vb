' This part of the byrBebas2 page handles the coverage limit, voiding of payments and printing of
' receipts. Typing a coverage limit moves any amount above that limit from the institution's share
' to the patient's share. It then recomputes balances, discount, rounding and final amounts in the
' text boxes, and saves the limit against the prescription. Confirming a void cancels the
' prescription's unvoided payments, then unposts and reopens the record. The print handlers take
' the receipt number from txtNobayar. The coverage and void code takes the prescription number
' from txtNoResep.
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.BussinessRules

Namespace Web
Partial Public Class byrBebas2
    Inherits PageBase

#Region "Controls"

#End Region

#Region "Update"

    ''' <summary>
    ''' Saves the limit against the prescription number in txtNoResep. A non-numeric entry reaches
    ''' this as 0 and is saved as 0.
    ''' </summary>
    Private Sub UpdateCoverageLimit(ByVal _coverageLimit As Decimal)
        Dim myRecord As New BussinessRules.resepBebasHd
        myRecord.Noresep = txtNoResep.Text.Trim
        myRecord.CoverageLimit = _coverageLimit
        myRecord.UpdateCoverageLimit()
        myRecord.Dispose()
        myRecord = Nothing
    End Sub

#End Region

#Region "Panel"
    ''' <summary>
    ''' Switches back from the receivable confirmation panel to the data panel without changing any
    ''' data.
    ''' </summary>
    Private Sub btnCancelPiutang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelPiutang.Click
        CommonFunction.ShowPanel(pnlData, True)
        CommonFunction.ShowPanel(pnlKonfirmasiPiutang, False)

    End Sub
#End Region

    Private Sub txtCoverageLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCoverageLimit.TextChanged
        ' The number is reformatted with group separators and two decimals before anything else
        ' reads the box.
        If IsNumeric(txtCoverageLimit.Text.Trim) Then txtCoverageLimit.Text = Format(CDbl(txtCoverageLimit.Text), "#,##0.00")
        Dim nominalPembulatan As Decimal
        Dim nominaldiskon As Decimal
        ' Each box that isn't numeric counts as 0 in these sums.
        Dim totCoverage As Decimal = IIf(IsNumeric(txtCoverageLimit.Text.Trim), txtCoverageLimit.Text.Trim, 0)
        Dim totTotalRecord As Decimal = IIf(IsNumeric(txtTAPasien.Text.Trim), txtTAPasien.Text.Trim, 0)
        Dim totCoverageRecord As Decimal = IIf(IsNumeric(txtTAInstansi.Text.Trim), txtTAInstansi.Text.Trim, 0)
        Dim totBayar As Decimal = IIf(IsNumeric(txtBayarPasien.Text.Trim), txtBayarPasien.Text.Trim, 0)
        Dim totBayarIns As Decimal = IIf(IsNumeric(txtBayarInstansi.Text.Trim), txtBayarInstansi.Text.Trim, 0)
        Dim totSisa As Decimal
        Dim totSisaIns As Decimal

        ' Example: limit 300, institution record 500, patient record 200. The patient's starting
        ' amount becomes 200 + 500 - 300 = 400 and the institution's becomes 300. A limit of 500
        ' or more leaves both recorded amounts unchanged.
        If totCoverage < totCoverageRecord Then
            txtTotalAwalPasien.Text = Format(totTotalRecord + totCoverageRecord - totCoverage, "#,##0.00")
            ' The institution's starting amount takes the already formatted limit text.
            txtTotalAwalInstansi.Text = txtCoverageLimit.Text.Trim
        Else
            txtTotalAwalPasien.Text = Format(totTotalRecord, "#,##0.00")
            txtTotalAwalInstansi.Text = Format(totCoverageRecord, "#,##0.00")
        End If


        ' The adjusted starting amounts are read back from the boxes, so the balances below use
        ' the shifted split.
        totTotalRecord = IIf(IsNumeric(txtTotalAwalPasien.Text.Trim), txtTotalAwalPasien.Text.Trim, 0)
        totCoverageRecord = IIf(IsNumeric(txtTotalAwalInstansi.Text.Trim), txtTotalAwalInstansi.Text.Trim, 0)
        totSisa = totTotalRecord - totBayar
        totSisaIns = totCoverageRecord - totBayarIns

        ' Payments above the starting amount give a balance of 0, never a negative one.
        totSisa = IIf(totSisa < 0, 0, totSisa)
        totSisaIns = IIf(totSisaIns < 0, 0, totSisaIns)

        txtSisaPasien.Text = Format(totSisa, "#,##0.00")
        txtSisaInstansi.Text = Format(totSisaIns, "#,##0.00")
        ' The totals due are set to the remaining balances.
        txtTotalPasien.Text = txtSisaPasien.Text
        txtTotalInstansi.Text = txtSisaInstansi.Text

        totTotalRecord = IIf(IsNumeric(txtTotalPasien.Text.Trim), txtTotalPasien.Text.Trim, 0)
        Dim totalDiskon As Decimal = IIf(IsNumeric(txtPDiskon.Text.Trim), txtPDiskon.Text.Trim, 0)
        ' txtPDiskon is a percentage of the patient's total. Example: total 250 at 10 gives a
        ' discount of 25.
        nominaldiskon = totTotalRecord * totalDiskon / 100
        ' This is Pembulatan's result minus the discounted amount. Adding it back below makes the
        ' patient's final amount equal Pembulatan's result.
        nominalPembulatan = (Pembulatan(totTotalRecord - nominaldiskon)) - (totTotalRecord - nominaldiskon)

        txtPembayaranPasien_NominalPembulatan.Text = Format(nominalPembulatan, "#,##0.00")
        txtDiskon.Text = Format(nominaldiskon, "#,##0.00")
        txtPembayaranPasien_Akhir.Text = Format(totTotalRecord - nominaldiskon + nominalPembulatan, "#,##0.00")
        ' The institution's final amount gets no discount or rounding.
        txtPembayaranInstansi_Akhir.Text = txtTotalInstansi.Text

        ' The limit is saved on every text change, even when it matches the stored value.
        Me.UpdateCoverageLimit(totCoverage)

    End Sub

#Region "Print"
    Private Sub PrintKwitansiDet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintKwitansiDet.Click
        ' The receipt number is escaped into the query, and the whole URL is escaped again to sit
        ' inside the quoted script string. The popup always uses http and the current host.
        Dim strUrl As String = "http://" & Context.Request.Url.Host & "/prohms/rj_print/FM/CetakKwitansiDetilFM.aspx?nokwitansi=" & Uri.EscapeDataString(txtNobayar.Text) & "&language=ind"
        Response.Write("<script language=javascript>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(strUrl) & "','_CetakKwitansiDet','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
        ' This runs on the server whether or not the browser later opens the popup.
        UpdateIscetak()
    End Sub
    ''' <summary>
    ''' Same as the Indonesian receipt but with language eng. It shares the window name, so it
    ''' reuses that popup.
    ''' </summary>
    Private Sub PrintKwitansiDeteng_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintKwitansiDeteng.Click
        Dim strUrl As String = "http://" & Context.Request.Url.Host & "/prohms/rj_print/FM/CetakKwitansiDetilFM.aspx?nokwitansi=" & Uri.EscapeDataString(txtNobayar.Text) & "&language=eng"
        Response.Write("<script language=javascript>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(strUrl) & "','_CetakKwitansiDet','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
        UpdateIscetak()
    End Sub

#End Region

#Region "Void"
    ''' <summary>
    ''' Returns False and shows a message when any row for the transaction has isLockTransUnit set
    ''' to 'True'. No rows, or no locked row, returns True.
    ''' </summary>
    Private Function ValidasiTreasury(ByVal Notransaksi As String) As Boolean
        Dim myBusRule As New byrBebas
        Dim myDataView As DataView
        myDataView = New DataView(myBusRule.SelectAllByNoTransaksi(Notransaksi.Trim))
        myBusRule.Dispose()
        myBusRule = Nothing
        myDataView.RowFilter = "isLockTransUnit = 'True'"
        If myDataView.Count > 0 Then
            CommonFunction.MsgBox(Me, "No. Transaksi " & Notransaksi.Trim & " Sudah Masuk Ke Treasury.")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' True when the prescription has at least one unvoided payment. The rule object is disposed on
    ''' both return paths.
    ''' </summary>
    Private Function cekbayar(ByVal NoResep As String) As Boolean
        Dim baru As New byrBebas
        With baru
            .Noresep = NoResep.Trim
            If .SelectByNoResepNotVoid().Rows.Count > 0 Then
                .Dispose()
                Return True
            End If
            .Dispose()
        End With
        baru = Nothing
        Return False
    End Function
    Private Sub btnYesVoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYesVoid.Click
        Dim myByrNontunaiDetailRows As DataRow
        Dim myBusRule As New byrBebas
        With myBusRule
            .NoBayar = Trim(txtNobayar.Text)
            .Noresep = Trim(txtNoResep.Text)
            Dim dtByr As DataTable = myBusRule.SelectByNoResepNotVoid
            ' Voiding runs when at least one non-voided payment exists. Every one of them is
            ' voided, not just the payment shown.
            If dtByr.Rows.Count > 0 Then
                If dtByr.Rows.Count > 0 Then
                    For Each myByrNontunaiDetailRows In dtByr.Rows
                        .NoBayar = CType(myByrNontunaiDetailRows("nobayar"), String)
                        ' Loads the record for this payment number before the cancel fields are
                        ' set, so each row is updated on its own.
                        .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        .Lupdate = Now
                        .Updater = LoggedOnUserID
                        .Batal = True
                        .Update()

                    Next
                    ' Only after every payment is cancelled does the page hide the confirmation,
                    ' show pnlBatal, unpost and reopen the record. With no unvoided payments
                    ' nothing changes and the confirmation stays visible.
                    _ShowKonfirmasiVoid(False)
                    pnlBatal.Visible = True
                    _doUnPosting()
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                End If
            End If
            .Dispose()
        End With
        myBusRule = Nothing
    End Sub

    ''' <summary>
    ''' Closes the void confirmation without touching any payment.
    ''' </summary>
    Private Sub btnCancelVoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelVoid.Click
        _ShowKonfirmasiVoid(False)
    End Sub
#End Region

    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Dim myRpt As MyReport

        ' Both receipt choices send the same report code and receipt number; the English one adds
        ' the language Eng, as the English reprint does. Any other selection prints nothing.
        Select Case rdbCetakan.SelectedValue.Trim
            Case "CetakKuitansi"
                myRpt = New MyReport
                With myRpt
                    .ReportCode = "89038"
                    .AddParameters(Me.txtNobayar.Text.Trim, False)
                    ' The preview output for the current host and the medicalrecord setting goes
                    ' straight into the response.
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    .Dispose()
                End With
                myRpt = Nothing
            Case "CetakKuitansi-En"
                myRpt = New MyReport
                With myRpt
                    .ReportCode = "89038"
                    .AddParameters(Me.txtNobayar.Text.Trim, False)
                    .AddParameters("Eng", False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    .Dispose()
                End With
                myRpt = Nothing

            Case Else

        End Select
    End Sub

End Class
End Namespace
