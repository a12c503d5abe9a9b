' Supports the inpatient prescription page. It prices packaging for two add-row forms from the
' packaging master, fills an institution name from its code, and switches buttons, grid columns
' and toolbar between the posted and unposted states. It also sorts the grid from a DataView held
' in session, sends label text straight to a printer, and opens print previews. The prescription
' number in txtNoResep keys every print and payment action, so it must be filled before they run.
' The grid DataView must be stored in session under "DictatedDV" before any sort or rebind.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Math
Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.Medinfras

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Public Class resepri
    Inherits PageBase

#Region "Embalace"

        ''' <summary>
        ''' Derives the packaging fee for the R form from the chosen packaging code and the
        ''' quantity. When JenisHarga is "1" the fee is unit price times quantity, for example
        ''' HargaSatuan 1500 and quantity 3 give "4,500.00". Any other JenisHarga uses a price
        ''' looked up from kemasanDt by code and quantity. An unknown code or no matching price row
        ''' gives "0.00".
        ''' </summary>
        Private Sub _HitungEmbalaceR()
            ' Blank input becomes "0.00" so the CDbl calls further down always get parseable text.
            If Trim(Me.AddNewRow_txtJumlahR.Text) = "" Then Me.AddNewRow_txtJumlahR.Text = "0.00"

            ' Empty or non-numeric text gives a fee of 0.00 instead of a conversion error.
            If Not IsNumeric(Trim(Me.AddNewRow_txtJumlahR.Text)) Then
                Me.AddNewRow_lblHargaKemasanR.Text = "0.00"
                Return
            End If
            ' There is no Return here, so the lookup below still runs and replaces this value.
            ' With unit pricing the result is still 0.00 because the price is multiplied by zero.
            If CDbl(Trim(Me.AddNewRow_txtJumlahR.Text)) = 0 Then
                Me.AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If

            ' SelectOne runs on this same object, and JenisHarga and HargaSatuan are then read
            ' from it. It is disposed once the fee is set.
            Dim xkemasanHd As New DRAVANIX.BussinessRules.kemasanHd
            With xkemasanHd
                .KdKemasan = Trim(Me.AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                If (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    If .JenisHarga.Value = "1" Then 'Satuan
                        ' The "#,##0.00" format adds group separators and two decimals, for
                        ' example 12345.5 becomes "12,345.50".
                        Me.AddNewRow_lblHargaKemasanR.Text = Format(Convert.ToDouble(.HargaSatuan.Value) * CDbl(Me.AddNewRow_txtJumlahR.Text), "#,##0.00")
                    Else
                        ' Non-unit pricing: SelectForHarga filters by both KdKemas and Jumlah, so
                        ' the price depends on the quantity. When several rows match, Harga is
                        ' taken from this object after the query.
                        Dim xkemasanDt As New DRAVANIX.BussinessRules.kemasanDt
                        With xkemasanDt
                            .KdKemas = Trim(Me.AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                            .Jumlah = CDbl(Me.AddNewRow_txtJumlahR.Text)
                            If (.SelectForHarga().Rows.Count > 0) Then
                                Me.AddNewRow_lblHargaKemasanR.Text = Format(.Harga.Value, "#,##0.00")
                            Else
                                Me.AddNewRow_lblHargaKemasanR.Text = "0.00"
                            End If
                        End With
                        ' The detail object is created and disposed only inside this branch, so
                        ' the unit-price path never opens it.
                        xkemasanDt.Dispose()
                        xkemasanDt = Nothing
                    End If
                Else
                    Me.AddNewRow_lblHargaKemasanR.Text = "0.00"
                End If
            End With
            xkemasanHd.Dispose()
            xkemasanHd = Nothing
        End Sub

        ''' <summary>
        ''' Same pricing rules as the R form, applied to the O form controls. There is no blank or
        ''' IsNumeric guard here, so AddNewRow_txtJumlahO must already hold numeric text. Otherwise
        ''' CDbl throws an InvalidCastException before any label is set.
        ''' </summary>
        Private Sub _HitungEmbalaceO()

            If CDbl(Trim(Me.AddNewRow_txtJumlahO.Text)) = 0 Then
                Me.AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If

            Dim xkemasanHd As New DRAVANIX.BussinessRules.kemasanHd
            With xkemasanHd
                .KdKemasan = Trim(Me.AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                If (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                    If .JenisHarga.Value = "1" Then 'Satuan
                        Me.AddNewRow_lblHargaKemasanO.Text = Format(Convert.ToDouble(.HargaSatuan.Value) * CDbl(Me.AddNewRow_txtJumlahO.Text), "#,##0.00")
                    Else
                        Dim xkemasanDt As New DRAVANIX.BussinessRules.kemasanDt
                        With xkemasanDt
                            .KdKemas = Trim(Me.AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                            .Jumlah = CDbl(Me.AddNewRow_txtJumlahO.Text)
                            If (.SelectForHarga().Rows.Count > 0) Then
                                Me.AddNewRow_lblHargaKemasanO.Text = Format(.Harga.Value, "#,##0.00")
                            Else
                                Me.AddNewRow_lblHargaKemasanO.Text = "0.00"
                            End If
                        End With
                        xkemasanDt.Dispose()
                        xkemasanDt = Nothing
                    End If
                Else
                    Me.AddNewRow_lblHargaKemasanO.Text = "0.00"
                End If
            End With
            xkemasanHd.Dispose()
            xkemasanHd = Nothing
        End Sub

#End Region

#Region "Instansi"

    ''' <summary>
    ''' Looks up the institution code typed in txt and writes its trimmed name into lbl. lbl is
    ''' cleared when no current record matches, so a stale name never stays next to an unknown code.
    ''' </summary>
    Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As TextBox)
        Dim myInst As New DRAVANIX.BussinessRules.Instansi
        With myInst
            .Kdinstansi = Trim(txt.Text)
            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lbl.Text = Trim(.Nminstansi.Value)
            Else
                lbl.Text = String.Empty
            End If
        End With
        myInst.Dispose()
        myInst = Nothing
    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Sets up buttons for a freshly opened prescription. Posted prescriptions become read-only but
    ''' payable and can be unposted. Unposted ones are editable, and their pay and unpost buttons
    ''' only show an alert.
    ''' </summary>
    Public Sub _initToolbarAfterOpen()
        If IsPosting() Then
            Me.btnReCalculate.Enabled = False
            ' Every value in the popup URL goes through _ScriptQueryValue, so it is both URL-safe
            ' and safe inside the single-quoted script literal. Setting returnValue to false keeps
            ' the button from posting back after the window opens.
            Me.btnBayar.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & PageBase.UrlBase & _
                                    "/byrBebas2.aspx?i=" & _
                                                _ScriptQueryValue(Trim(Me.txtNoResep.Text)) & _
                                                "&jnjual=" & _ScriptQueryValue(Trim(Me.ddlJenisPenjualan.SelectedItem.Value)) & _
                                                "&nama=" & _ScriptQueryValue(Trim(Me.lbtnNamaPasien.Text)) & _
                                                "&jnpasien=" & _ScriptQueryValue(Trim(Me.ddlJenisPasien.SelectedItem.Value)) & _
                                                "&kdinstansi=" & _ScriptQueryValue(Trim(Me.lblKodePerusahaan.Text)) & _
                                                "','_byrBebas', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            Me.btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")
            Me.btnAddNewRow.Enabled = False
            ' Hides the first two grid columns while posted; the unposted branch shows them again.
            Me.gridResep.Columns(0).Visible = False
            Me.gridResep.Columns(1).Visible = False
            CommonFunction.ShowPanel(Me.pnlposting, True)
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                ' The void button follows the edit right for this module, while approve, save and
                ' delete stay hidden regardless of rights.
                .VisibleButton(CSSToolbarItem.tidVoid) = AllowEdit(MODULE_ID.Trim())
            End With
        Else
            Me.btnReCalculate.Enabled = True
            ' The earlier handler is removed first so the popup script from a posted state is not
            ' kept. The alert then returns false, which cancels the click.
            Me.btnBayar.Attributes.Remove("OnClick")
            Me.btnBayar.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk melakukan pembayaran');return false;")
            Me.btnUnposting.Attributes.Remove("OnClick")
            Me.btnUnposting.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk membatalkan posting');return false;")
            Me.btnAddNewRow.Enabled = True
            Me.gridResep.Columns(0).Visible = True
            Me.gridResep.Columns(1).Visible = True
            CommonFunction.ShowPanel(Me.pnlposting, False)
            ' Toolbar button visibility for the unposted state is left to setToolbarVisibleButton.
            setToolbarVisibleButton()
        End If
    End Sub

    ''' <summary>
    ''' Applies the same settings as the posted branch of _initToolbarAfterOpen without checking
    ''' IsPosting. It suits the moment right after a posting has succeeded.
    ''' </summary>
    Public Sub _initToolbarAfterPosting()
        Me.btnReCalculate.Enabled = False
        Me.btnBayar.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & PageBase.UrlBase & _
                                    "/byrBebas2.aspx?i=" & _
                                                _ScriptQueryValue(Trim(Me.txtNoResep.Text)) & _
                                                "&jnjual=" & _ScriptQueryValue(Trim(Me.ddlJenisPenjualan.SelectedItem.Value)) & _
                                                "&nama=" & _ScriptQueryValue(Trim(Me.lbtnNamaPasien.Text)) & _
                                                "&jnpasien=" & _ScriptQueryValue(Trim(Me.ddlJenisPasien.SelectedItem.Value)) & _
                                                "&kdinstansi=" & _ScriptQueryValue(Trim(Me.lblKodePerusahaan.Text)) & _
                                                "','_byrBebas', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
        Me.btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")
        Me.btnAddNewRow.Enabled = False
        Me.gridResep.Columns(0).Visible = False
        Me.gridResep.Columns(1).Visible = False
        CommonFunction.ShowPanel(Me.pnlposting, True)
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = AllowEdit(MODULE_ID.Trim())
        End With
    End Sub

#End Region

#Region "Sort Function"

    ''' <summary>
    ''' Toggles the sort on repeated clicks of one column. Clicking column X gives "X asc", clicking
    ''' X again gives "X desc", and clicking Y then gives "Y asc". The last column and direction
    ''' live in session under "SortExp" and "SortDir".
    ''' </summary>
    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        Dim strSortExpression As String
        Dim strSortDirection As String

        ' Retrieve the last column that was clicked.
        strSortExpression = Session.Item("SortExp")
        ' Retrieve the last sorting direction.
        strSortDirection = Session.Item("SortDir")

        ' If the sort column is the same as last time, swap the sort direction.
        If strSortExpression = e.SortExpression Then
            ' On the first sort the session values are Nothing. VB compares Nothing as an empty
            ' string, so any non-empty column falls into the new-column branch.
            If strSortDirection = "asc" Then
                strSortDirection = "desc"
            Else
                strSortDirection = "asc"
            End If
        Else
            ' Sort a new column in ascending order.
            strSortExpression = e.SortExpression
            strSortDirection = "asc"
        End If

        ' Save new values in session state.
        Session.Item("SortExp") = strSortExpression
        Session.Item("SortDir") = strSortDirection

        ' Rebind the data to the List control to show the sorted list.
        BindDataGrid(strSortExpression & " " & strSortDirection)
    End Sub

    ''' <summary>
    ''' Rebinds gridResep from the DataView stored in session under "DictatedDV", which must already
    ''' be set. An empty sort expression keeps the view's current order. A non-empty one such as "X
    ''' desc" sets the sort and stores the view back.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session.Item("DictatedDV"), DataView)
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session.Item("DictatedDV") = dv
        End If
        Me.gridResep.DataSource = dv
        Me.gridResep.DataBind()
    End Sub

#End Region

    Private Sub btnObatDalamLuar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnObatDalamLuar.Click
        CetakEtiket()
    End Sub

    ''' <summary>
    ''' Prints one label per row returned for the prescription number. For each row it picks a
    ''' printer name from the DirectPrint settings, builds a text block and sends it straight to
    ''' that printer. No rows means nothing is printed.
    ''' </summary>
    Private Sub CetakEtiket()
        Dim aturanMakan, AturanLain As String
        Dim objResepHd As New DRAVANIX.BussinessRules.ResepRiHd
        Dim resep As String
        Dim tgl As DateTime
        Dim _jam As String
        Dim _nmpasien As String
        Dim _obat As String
        Dim waktu As String
        Dim _dosis As String
        Dim _lokasiPrintEtiket As String
        Dim _namaRs As String
        Dim strTglResep As String
        Dim xNoRM As String
        Dim xNoReg As String
        Dim xNoResep As String
        Dim _jumlah As String
        Dim obatDalam As Boolean
        Dim xObatDalam As String
        Dim obj As New DRAVANIX.Common.SetVar
        Dim objStd As New DRAVANIX.BussinessRules.StdfieldDT
        Dim dt As DataTable = New DataTable
        With objResepHd
            .Noresep = txtNoResep.Text.Trim
            dt = .SelectForCetakEtiketRI
        End With
        ' SelectForCetakEtiketRI is called once with the trimmed prescription number; every field
        ' below comes from that result.
        If dt.Rows.Count > 0 Then
            For Each oRow As DataRow In dt.Rows

                xNoRM = ProcessNull.GetString(oRow("NoRM")).Trim
                xNoReg = ProcessNull.GetString(oRow("NoReg")).Trim
                xNoResep = ProcessNull.GetString(oRow("NoResep")).Trim
                strTglResep = Format(ProcessNull.GetDateTime(oRow("tglresep")), "dd-MM-yyyy")
                waktu = ProcessNull.GetString(oRow("jamResep")).Trim
                ' Despite its name, _namaRs holds the patient name from NmPasien, while
                ' _lokasiPrintEtiket holds nmrs and is printed as the first line.
                _namaRs = ProcessNull.GetString(oRow("NmPasien")).Trim
                _obat = ProcessNull.GetString(oRow("nmdesc1")).Trim
                aturanMakan = ProcessNull.GetString(oRow("aturan")).Trim
                AturanLain = ProcessNull.GetString(oRow("aturanlain")).Trim
                obatDalam = ProcessNull.GetBoolean(oRow("ObatDalam"))
                _lokasiPrintEtiket = ProcessNull.GetString(oRow("nmrs"))

                _dosis = ProcessNull.GetString(oRow("hasil"))
                ' Rows with ObatDalam true read the printer name from setting "DPrint23", and
                ' other rows read it from "DPrint22". A missing setting leaves an empty printer
                ' name. objStd is reused and queried again for each row.
                If obatDalam = True Then
                    With objStd
                        .KdField = "DirectPrint"
                        .KdUser = "DPrint23"
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            xObatDalam = .NmKdUser.Value.Trim
                        Else
                            xObatDalam = String.Empty
                        End If
                    End With
                Else
                    With objStd
                        .KdField = "DirectPrint"
                        .KdUser = "DPrint22"
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            xObatDalam = .NmKdUser.Value.Trim
                        Else
                            xObatDalam = String.Empty
                        End If
                    End With
                End If
                Dim [myclass] As New RawPrinterHelper
                Dim StrText As New System.Text.StringBuilder

                ' Label layout: nmrs, then the prescription number with date and time, patient
                ' name, aturan, aturanlain, and finally the dose and drug. Each line ends with CR
                ' LF, and the control characters around the text go to the printer unchanged.
                StrText.Append(Chr(27) & Chr(64) & Chr(15) & _lokasiPrintEtiket.Trim & Chr(13) & Chr(10))
                StrText.Append(Chr(27) & Chr(69) & xNoResep.Trim & Chr(27) & Chr(70) & Chr(0) & Chr(15) & "  " & strTglResep.Trim & " " & waktu.Trim & Chr(13) & Chr(10))
                StrText.Append(_namaRs.Trim & Chr(13) & Chr(10))
                StrText.Append(aturanMakan.Trim & Chr(13) & Chr(10))
                StrText.Append(AturanLain.Trim & Chr(13) & Chr(10))
                ' The dose is shown in brackets before the drug name, so hasil "2" with nmdesc1
                ' "X" prints as "(2) X".
                StrText.Append("(" & _dosis & ") " & _obat.Trim & Chr(13) & Chr(10))
                StrText.Append(Chr(18) & Chr(27) & Chr(120) & Chr(48) & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Chr(13) & Chr(10))

                ' Each row becomes its own print job on the printer chosen above.
                RawPrinterHelper.SendStringToPrinter(xObatDalam.Trim, StrText.ToString)
            Next
        End If
        ' The setting and prescription objects are disposed only after the loop, because every row
        ' reuses them.
        objStd.Dispose()
        objStd = Nothing
        objResepHd.Dispose()
        objResepHd = Nothing
    End Sub

    ''' <summary>
    ''' Opens the receipt window only when a prescription number is present. The host name is
    ''' escaped for the script literal, and the number is encoded by _ScriptQueryValue.
    ''' </summary>
    Private Sub PrintCetakNotaResep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintCetakNotaResep.Click
        If Len(Me.txtNoResep.Text) > 0 Then
            Response.Write("<script language=javascript>" & _
            "window.open('http://" & System.Web.HttpUtility.JavaScriptStringEncode(Context.Request.Url.Host) & "/prohms/rj_print/FM/CetakNotaResepRI.aspx?noresep=" & _ScriptQueryValue(Me.txtNoResep.Text) & "','_CetakNotaResepRI','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
        End If
    End Sub

    ''' <summary>
    ''' URL-encodes first so the value fits a query string, then escapes the result for a JavaScript
    ''' string literal. For example "A B&amp;C" becomes "A+B%26C", which has nothing left to escape.
    ''' </summary>
    Private Shared Function _ScriptQueryValue(ByVal value As String) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(value))
    End Function

    ''' <summary>
    ''' Picks a report by the selected print option and adds its parameters in the order the report
    ''' expects. It writes the preview output into the response. The inside and outside medicine
    ''' options share one report code and differ only by the "True" or "False" parameter. An
    ''' unmatched option writes nothing.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Select Case Me.rdbCetakan.SelectedValue
            Case "ctkNotaResep"
                Dim myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89027"
                    .AddParameters(Me.txtNoResep.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
            Case "ctkSalinanResep"
                Dim myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89029"
                    .AddParameters(Me.txtNoResep.Text.Trim, False)
                    .AddParameters(Me.LoggedOnUserID.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
            Case "ctkResep"
                Dim myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89030"
                    .AddParameters(Me.txtNoResep.Text.Trim, False)
                    .AddParameters(Me.txtNoJO.Text.Trim, False)
                    .AddParameters("RI_", False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
            Case "ctkObatDalam"
                Dim myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89028"
                    .AddParameters(Me.txtNoResep.Text.Trim, False)
                    .AddParameters("True", False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
            Case "ctkObatLuar"
                Dim myReport = New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89028"
                    .AddParameters(Me.txtNoResep.Text.Trim, False)
                    .AddParameters("False", False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Direct label printing runs only when the DirectPrint setting for "RS_" is exactly "1".
    ''' Otherwise the click does nothing, and the selected label option is passed on as the print
    ''' address.
    ''' </summary>
    Private Sub btnRightPanelPrintEtiket_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrintEtiket.Click
        If DRAVANIX.Common.Methods.GetSettingParameter("DirectPrint", "RS_") = "1" Then
            PrinterZebra(Me.rdbEtiket.SelectedValue.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Delegates label generation with the trimmed prescription number, the "RI_" prefix and the
    ''' print address, then disposes the helper.
    ''' </summary>
    Private Sub PrinterZebra(ByVal strPrintAddress As String)
        Dim objPrintOtomatis As New DRAVANIX.Web.secure.transaksi.PrintOtomatis
        objPrintOtomatis.GenerateEtiket(Me.txtNoResep.Text.Trim, "RI_", strPrintAddress.Trim)
        objPrintOtomatis.dispose()
    End Sub

    ''' <summary>
    ''' The branch is chosen by the item code box, not by the substitute box that raised the event.
    ''' With a code present the item is reloaded using the substitute text. Without one the add-row
    ''' form is reset.
    ''' </summary>
    Private Sub AddNewRow_txtSubsBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSubsBarang.TextChanged
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord, Me.AddNewRow_txtSubsBarang.Text.Trim, True, Me.AddNewRow_chkCito.Checked, True)

        Else
            ' Reset state: name and unit labels are cleared and amounts set to "0.00". Unit mode
            ' is selected with both modes enabled, and the discount is unchecked and read-only.
            Me.AddNewRow_lblNamaBarang.Text = "" : Me.lblKadar.Text = "0" : Me.lblKdSatuan.Text = "" : Me.lblSatuanKc.Text = "" : Me.lblPotong.Text = "0"
            Me.AddNewRow_rbtnSatuan.Enabled = True : Me.AddNewRow_rbtnKadar.Enabled = True : Me.AddNewRow_rbtnSatuan.Checked = True : Me.AddNewRow_rbtnKadar.Checked = False
            Me.AddNewRow_txtJumlahObat.Text = "0.00" : Me.AddNewRow_txtJumlahR.Enabled = True : Me.AddNewRow_txtJumlahR.Text = "0.00"
            Me.AddNewRow_Satuan.Text = "" : Me.AddNewRow_Satuan_code.Text = "" : Me.AddNewRow_txtDiskon.Text = "0.00" : Me.chkdiskon.Checked = False : Me.AddNewRow_txtDiskon.ReadOnly = True
            Me.AddNewRow_txtHarga.Text = "0.00" : Me.AddNewRow_txtSelisih.Text = "0.00" : Me.AddNewRow_txtJumlahR.Text = "0.00" : Me.AddNewRow_Hasil.Text = "0.00" : Me.AddNewRow_txtTotal.Text = "0.00"
            Me.AddNewRow_txtHpr.Text = "0.00" : Me.AddNewRow_txtHargaDsr.Text = "0.00" : Me.AddNewRow_txtMarkUp.Text = "0.00" : Me.AddNewRow_txtCoverage.Text = "0.00"
        End If
    End Sub

End Class
End Namespace
