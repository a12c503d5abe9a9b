' Prints prescription labels and reports for the outpatient prescription page, and handles grid
' sorting and resetting the item-entry fields. Label printing reads every label row for the
' prescription number in txtNoResep. For each row it looks up a raw printer address from
' standard-field settings, chosen by the ObatDalam flag, and sends ESC/P control text straight to
' that printer. Report buttons fill a MyReport with a report code and positional parameters, then
' write its preview URL into the response. Sorting keeps the column and direction in session and
' re-sorts the DataView cached under "DictatedDV", so that view must already be in session before
' a sort click.
Imports System.Net.Mail
Imports System.Data.DataView
Imports System.Data.DataRowView
Imports System.Web.UI.WebControls.DataGridColumnCollection
Imports System.Web.UI.WebControls.DataGridColumn
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Security
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.Medinfras.BusinessLogicLayer
Imports System.Data.SqlClient
Imports System.Web.UI
Imports DRAVANIX.Common.BussinessRules


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class reseprj
    Inherits PageBase

    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList

#Region "Cetak Label Etiket"


    ''' <summary>
    ''' Each row of the query becomes one label. Despite its name, tgl carries the prescription
    ''' number and tgPrep carries the prescription date.
    ''' </summary>
    Private Sub CetakEtiket()
        Dim oET As DRAVANIX.Common.SetVar = New DRAVANIX.Common.SetVar

        Dim tgl As String
        Dim cjam As String
        Dim nmpas As String
        Dim nmrs As String
        Dim lineTwo As String
        Dim lineThree As String
        Dim lineFour As String
        Dim hasil As String
        Dim cetakan As Boolean
        Dim tgPrep As String
        Dim oDtStd2 As DataTable
        ' One StdfieldDT is reused for every row. KdField and KdUser are set again before each
        ' SelectOne, so every row does its own lookup.
        Dim oStdField2 As New DRAVANIX.BussinessRules.StdfieldDT
        oDtStd2 = New DataTable
        Dim strAdr As String
        Dim oResepHd As New DRAVANIX.BussinessRules.resepHd
        With oResepHd
            .Noresep = txtNoResep.Text.Trim
        End With

        Dim oDataTable As DataTable
        oDataTable = oResepHd.SelectForCetakEtiketRJ()

        ' An empty result prints nothing, but the objects below are still released.
        If oDataTable.Rows.Count > 0 Then

            For Each oRow As DataRow In oDataTable.Rows
                Dim strNoRm As String
                Dim strNoKunjungan As String

                strNoRm = ProcessNull.GetString(oRow("NoRM")).Trim
                strNoKunjungan = ProcessNull.GetString(oRow("NoReg")).Trim
                tgl = ProcessNull.GetString(oRow("NoResep")).Trim
                ' The prescription date is printed as two-digit day, two-digit month and
                ' four-digit year, joined by dashes.
                tgPrep = Format(ProcessNull.GetDateTime(oRow("TglResep")), "dd-MM-yyyy")
                cjam = ProcessNull.GetString(oRow("JamResep")).Trim
                nmpas = ProcessNull.GetString(oRow("NmPasien")).Trim
                lineFour = ProcessNull.GetString(oRow("nmdesc1")).Trim
                lineTwo = ProcessNull.GetString(oRow("aturan")).Trim
                lineThree = ProcessNull.GetString(oRow("aturanlain")).Trim
                cetakan = ProcessNull.GetBoolean(oRow("ObatDalam"))
                nmrs = ProcessNull.GetString(oRow("nmrs"))
                hasil = ProcessNull.GetString(oRow("hasil"))

                ' Rows whose ObatDalam is true go to the address stored for user DPrint21, and all
                ' other rows go to DPrint20. If no setting row exists, strAdr is an empty string
                ' and is still passed to SendStringToPrinter.
                If cetakan = True Then
                    With oStdField2
                        .KdField = "DirectPrint"
                        .KdUser = "DPrint21"
                        If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            strAdr = .NmKdUser.Value.Trim
                        Else
                            strAdr = String.Empty
                        End If
                    End With
                Else
                    With oStdField2
                        .KdField = "DirectPrint"
                        .KdUser = "DPrint20"
                        If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            strAdr = .NmKdUser.Value.Trim
                        Else
                            strAdr = String.Empty
                        End If
                    End With
                End If

                ' A new helper is created and a separate send is made for each row, so each label
                ' is its own print job.
                Dim rwprinter As RawPrinterHelper
                rwprinter = New RawPrinterHelper
                'Nama rumah sakit
                Dim oStringBuilder As New StringBuilder
                ' ESC @ resets the printer to its defaults, then Chr(15) switches to condensed
                ' print for the hospital name.
                oStringBuilder.Append(Chr(27) + "@" + Chr(15) + nmrs.Trim + vbCrLf)
                'Nomor resep dan tanggal resep
                oStringBuilder.Append(Chr(27) + "E" + tgl.Trim + Chr(27) + "F" + Chr(0) + Chr(15) + "  " + tgPrep.Trim + " " + cjam.Trim + vbCrLf)
                'Nama pasien
                oStringBuilder.Append(nmpas.Trim + vbCrLf)
                'Aturan pakai
                oStringBuilder.Append(lineTwo.Trim + vbCrLf)
                'Aturan lain
                oStringBuilder.Append(lineThree.Trim + vbCrLf)

                'Nama obat dan Nama Singkatan dokter
                oStringBuilder.Append("(" & hasil & ") " & lineFour.Trim + vbCrLf)
                ' Chr(18) cancels condensed mode and ESC x0 selects draft quality, leaving the
                ' printer in a plain state. The three blank lines feed the label past the head.
                oStringBuilder.Append(Chr(18) + Chr(27) + "x0" + vbCrLf + vbCrLf + vbCrLf)
                rwprinter.SendStringToPrinter(strAdr.Trim, oStringBuilder.ToString)
            Next
        End If

        oStdField2 = Nothing
        oResepHd.Dispose()
        oResepHd = Nothing
    End Sub
#End Region

#Region "method"
    ''' <summary>
    ''' Clicking the sorted column again flips the direction, and clicking a new column starts at
    ''' ascending. Clicking NoResep twice gives "NoResep asc" and then "NoResep desc". On the first
    ''' click the session values are empty, so they differ from the expression and ascending is
    ''' chosen.
    ''' </summary>
    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        Dim strSortExp As String
        Dim strSortDir As String

        strSortExp = Session("SortExp")
        strSortDir = Session("SortDir")

        If strSortExp <> e.SortExpression Then
            strSortExp = e.SortExpression
            strSortDir = "asc"
        Else
            If strSortDir = "asc" Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If
        End If

        Session("SortExp") = strSortExp
        Session("SortDir") = strSortDir
        BindDataGrid(strSortExp & " " & strSortDir)
    End Sub
    ''' <summary>
    ''' The DataView must already be in Session("DictatedDV"). An empty expression rebinds it in its
    ''' current order, and a non-empty one is applied and stored back so later binds keep that
    ''' order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim dtView As DataView

        dtView = DirectCast(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dtView.Sort = sortExpression
            Session("DictatedDV") = dtView
        End If

        gridResep.DataSource = dtView
        gridResep.DataBind()

    End Sub
#End Region

#Region " Printer Cetak Langsung "
    ''' <summary>
    ''' No window opens when the number is empty. The number is URL-encoded first, then
    ''' JavaScript-encoded, so it fits both the query string and the single-quoted script argument.
    ''' </summary>
    Private Sub PrintCetakNotaResep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintCetakNotaResep.Click
        If Len(txtNoResep.Text) > 0 Then
            Response.Write("<script language=javascript>window.open('http://" + Context.Request.Url.Host + "/prohms/rj_print/FM/CetakNotaResepRJ.aspx?noresep=" & Global.System.Web.HttpUtility.JavaScriptStringEncode(Global.System.Web.HttpUtility.UrlEncode(txtNoResep.Text)) & "','_CetakNotaResepRJ','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
        End If
    End Sub

    ''' <summary>
    ''' The report reads its parameters by position, so they must stay in this order: prescription
    ''' number, JO number, the literal "RAWAT JALAN", then the user group.
    ''' </summary>
    Private Sub btnCetakResepDokter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCetakResepDokter.Click
        Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
        With oReport
            .ReportCode = "89030"
            .AddParameters(txtNoResep.Text.Trim)
            .AddParameters(txtNoJO.Text.Trim)
            .AddParameters("RAWAT JALAN")
            .AddParameters(LoggedOnUserGroupID)
            Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
        End With
        oReport.Dispose()
    End Sub

#End Region

#Region " Button Action "
    ''' <summary>
    ''' The radio value picks the report. A value not listed here writes nothing. Every option uses
    ''' the "medicalrecord" preview target, whereas btnCetakResepDokter uses "pharmacy" for report
    ''' 89030.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Select Case rdbCetakan.SelectedValue
            Case "ctkNotaResep"
                Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                With oReport
                    .ReportCode = "89031"
                    .AddParameters(txtNoResep.Text.Trim)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
            Case "ctkSalinanResep"
                Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                With oReport
                    .ReportCode = "89032"
                    .AddParameters(txtNoResep.Text.Trim)
                    .AddParameters(LoggedOnUserID.Trim)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
            ' This case passes the same four parameters as btnCetakResepDokter.
            Case "ctkResep"
                Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                With oReport
                    .ReportCode = "89030"
                    ' This option passes the same parameters, in the same order, as the
                    ' doctor's prescription print.
                    .AddParameters(txtNoResep.Text.Trim)
                    .AddParameters(txtNoJO.Text.Trim)
                    .AddParameters("RAWAT JALAN")
                    .AddParameters(LoggedOnUserGroupID)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
            ' ctkObatDalam and ctkObatLuar share report 89033. They differ only in the second
            ' parameter, "True" or "False".
            Case "ctkObatDalam"
                Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                With oReport
                    .ReportCode = "89033"
                    .AddParameters(txtNoResep.Text.Trim)
                    .AddParameters("True")
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
            Case "ctkObatLuar"
                Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                With oReport
                    .ReportCode = "89033"
                    .AddParameters(txtNoResep.Text.Trim)
                    .AddParameters("False")
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Labels go out only when the DirectPrint setting for "RS_" is exactly "1". Otherwise the
    ''' click does nothing. The selected rdbEtiket value is used as the printer address.
    ''' </summary>
    Private Sub btnRightPanelPrintEtiket_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrintEtiket.Click
        If DRAVANIX.Common.Methods.GetSettingParameter("DirectPrint", "RS_") = "1" Then
            PrinterZebra(rdbEtiket.SelectedValue.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Label layout and sending are left to PrintOtomatis.GenerateEtiket, called with the "RJ_"
    ''' prefix. The object is disposed right after the one call.
    ''' </summary>
    Private Sub PrinterZebra(ByVal strPrintAddress As String)
        Dim oClass As New Web.secure.transaksi.PrintOtomatis

        oClass.GenerateEtiket(txtNoResep.Text.Trim, "RJ_", strPrintAddress.Trim)

        oClass.dispose()
    End Sub

#End Region

#Region " Control Action "
    ''' <summary>
    ''' With an item code present, the item is reopened using the text typed in the substitute box.
    ''' With no code, the entry row is reset through ClearItemFields.
    ''' </summary>
    Private Sub AddNewRow_txtSubsBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSubsBarang.TextChanged
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, True, AddNewRow_chkCito.Checked, True)
        Else
            ClearItemFields()
        End If
    End Sub

    ''' <summary>
    ''' Back to no item: unit mode, discount off and editable, every amount 0.00.
    ''' </summary>
    Private Sub ClearItemFields()
        AddNewRow_lblNamaBarang.Text = String.Empty
        ' The hidden labels (kadar and potong) are set to "0", while the visible amount boxes
        ' below use "0.00".
        lblKadar.Text = "0"
        lblKdSatuan.Text = String.Empty
        lblSatuanKc.Text = String.Empty
        lblPotong.Text = "0"

        ' Both measure modes are enabled again, and unit mode is selected so a new item starts in
        ' that mode.
        AddNewRow_rbtnSatuan.Enabled = True
        AddNewRow_rbtnKadar.Enabled = True
        AddNewRow_rbtnSatuan.Checked = True
        AddNewRow_rbtnKadar.Checked = False
        AddNewRow_txtJumlahObat.Text = "0.00"

        AddNewRow_txtJumlahR.Enabled = True
        AddNewRow_txtJumlahR.Text = "0.00"
        AddNewRow_Satuan.Text = String.Empty
        AddNewRow_Satuan_code.Text = String.Empty
        AddNewRow_txtDiskon.Text = "0.00"
        chkdiskon.Checked = False
        AddNewRow_txtDiskon.ReadOnly = False

        AddNewRow_txtHarga.Text = "0.00"
        AddNewRow_txtSelisih.Text = "0.00"
        AddNewRow_txtJumlahR.Text = "0.00"
        AddNewRow_Hasil.Text = "0.00"
        AddNewRow_txtTotal.Text = "0.00"
        AddNewRow_txtHpr.Text = "0.00"
        AddNewRow_txtHargaDsr.Text = "0.00"
        AddNewRow_txtMarkUp.Text = "0.00"
        AddNewRow_txtCoverage.Text = "0.00"
    End Sub

#End Region
End Class
End Namespace
