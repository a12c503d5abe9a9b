' Code-behind for an inpatient prescription page that saves the patient shown on screen, fills
' price and name labels from lookup records, sets up the toolbar and payment button from the
' posting state, sorts the prescription grid and sends report previews. Each lookup helper follows
' the same pattern: create a business object, set its key fields, call a select method, copy the
' returned values into page controls, then dispose it. The grid sort keeps its column, direction
' and DataView in Session, so a DataView must already be stored under "DictatedDV" before a sort
' event arrives.
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports System.Web.UI.WebControls

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
Partial Public Class ResepRi2
    Inherits PageBase

#Region "utk simpan data pasien"
    ''' <summary>
    ''' Inserts or updates the patient record whose key is the trimmed lblNoRm text; the existence
    ''' check decides which call is made.
    ''' </summary>
    Private Sub _SaveNocm()
        Dim objPatientRI As New BussinessRules.pasienri
        Dim isDataPatientRIExist As Boolean
        isDataPatientRIExist = False
        With objPatientRI

            .nocm = Trim(lblNoRm.Text)
            ' The select runs before the fields are assigned, so the values set below replace
            ' whatever it loaded before Update or Insert runs.
            isDataPatientRIExist = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

            .nama = Trim(lbtnNamaPasien.Text)
            .marga = String.Empty

            ' Only the exact label texts "LAKI-LAKI" and "PEREMPUAN" map to "L" and "P"; any other
            ' text, including an empty label, stores an empty code.
            If lblJenisKelamin.Text = "LAKI-LAKI" Then
                .kdseks = "L"
            ElseIf lblJenisKelamin.Text = "PEREMPUAN" Then
                .kdseks = "P"
            Else
                .kdseks = ""

            End If


            .alamat = lbtnAlamat.Text
            .notelp = lblTelp.Text
            ' The birth date label must be in dd-MM-yyyy form, for example 05-03-1980.
            .tgllahir = CommonFunction.CDate(lbtnTglLahir.Text, "dd-MM-yyyy")

            If isDataPatientRIExist Then
                'update
                .Update()
            Else
                'insert
                .Insert()

            End If

        End With

        objPatientRI.Dispose()
        objPatientRI = Nothing
    End Sub

#End Region

#Region "utk embalace dan uang racikan"

    ''' <summary>
    ''' Shows the record name for the code selected in a dropdown, and clears the label when no
    ''' record matches. With no selected item it returns at once and leaves the label as it was.
    ''' </summary>
    Private Sub _OpenKemasan(ByVal obj As System.Web.UI.WebControls.DropDownList, ByVal objlbl As Label)

        If IsNothing(obj.SelectedItem) Then Return
        Dim myClassKemasanHd As New KemasanHd
        With myClassKemasanHd
            .KdKemasan = Trim(obj.SelectedItem.Value)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                objlbl.Text = .NmKemasan.Value
            Else
                objlbl.Text = String.Empty
            End If
        End With
        myClassKemasanHd.Dispose()
        myClassKemasanHd = Nothing
    End Sub

    ''' <summary>
    ''' Fills AddNewRow_lblUangR from the UangR record for the selected code and company, then sets
    ''' AddNewRow_lblHargaKemasanR from the UangRDt record. Non-numeric quantity text sets the price
    ''' to 0.00 and stops.
    ''' </summary>
    Private Sub _HitungEmbalaceRAsKes()
        If Not IsNumeric(Trim(AddNewRow_txtJumlahR.Text)) Then
            AddNewRow_lblHargaKemasanR.Text = "0.00"
            Return
        End If
        ' A zero quantity presets the price to 0.00, but the lookups below still run and may
        ' overwrite it.
        If CDbl(Trim(AddNewRow_txtJumlahR.Text)) = 0 Then AddNewRow_lblHargaKemasanR.Text = "0.00"
        Dim myClassUangR As New UangR
        With myClassUangR
            .KdKemasan = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
            .KdInstansi = lblKodePerusahaan.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                AddNewRow_lblUangR.Text = Format(CDbl(.UangR.Value), "#,##0.00")
            End If
        End With
        myClassUangR.Dispose()
        myClassUangR = Nothing

        Dim myClassUangRDt As New UangRDt
        With myClassUangRDt
            .KdKemasan = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
            .KdInstansi = lblKodePerusahaan.Text.Trim
            If .SelectByKdKemasNKdInstansi.Rows.Count > 0 Then
                ' When Komulatif is true, the price is the Harga of the row that CekRange finds
                ' for the quantity in Nilai. If CekRange finds no row, the label keeps its earlier
                ' text.
                If .Komulatif.Value = True Then
                    .KdKemas = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
                    .Nilai = CDbl(AddNewRow_txtJumlahR.Text)
                    If .CekRange.Rows.Count > 0 Then
                        AddNewRow_lblHargaKemasanR.Text = Format(CDbl(.Harga.Value), "#,##0.00")
                    End If
                Else
                    AddNewRow_lblHargaKemasanR.Text = Format(CDbl(AddNewRow_lblUangR.Text) + (CDbl(.Harga.Value) * CDbl(AddNewRow_txtJumlahR.Text)), "#,##0.00")
                End If
            End If
        End With
        myClassUangRDt.Dispose()
        myClassUangRDt = Nothing
    End Sub

    ''' <summary>
    ''' Computes the price label for the R row from the KemasanHd record. Blank quantity becomes
    ''' "0.00" first, and non-numeric quantity sets the price to 0.00 and returns.
    ''' </summary>
    Private Sub _HitungEmbalaceR()
        If Trim(AddNewRow_txtJumlahR.Text) = "" Then AddNewRow_txtJumlahR.Text = "0.00"
        If Not IsNumeric(Trim(AddNewRow_txtJumlahR.Text)) Then
            AddNewRow_lblHargaKemasanR.Text = "0.00"
            Return
        End If
        If Trim(AddNewRow_txtJumlahR.Text) = 0 Then AddNewRow_lblHargaKemasanR.Text = "0.00"
        Dim myClassKemasanHd As New KemasanHd
        With myClassKemasanHd
            .KdKemasan = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' JenisHarga "1" multiplies HargaSatuan by the quantity, for example 500 × 4 =
                ' 2,000.00. Any other value looks up a price row by code and quantity through
                ' KemasanDt.SelectForHarga, and falls back to 0.00 when no row is found.
                If .JenisHarga.Value = "1" Then
                    AddNewRow_lblHargaKemasanR.Text = Format(CDbl(.HargaSatuan.Value) * CDbl(AddNewRow_txtJumlahR.Text), "#,##0.00")
                Else
                    Dim myClassKemasanDt As New KemasanDt
                    With myClassKemasanDt
                        .KdKemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                        .Jumlah = CDbl(AddNewRow_txtJumlahR.Text)
                        If .SelectForHarga.Rows.Count > 0 Then
                            AddNewRow_lblHargaKemasanR.Text = Format(.Harga.Value, "#,##0.00")
                        Else
                            AddNewRow_lblHargaKemasanR.Text = "0.00"
                        End If
                    End With
                    myClassKemasanDt.Dispose()
                    myClassKemasanDt = Nothing
                End If
            Else
                ' An unknown code always resets the price to 0.00.
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If
        End With
        myClassKemasanHd.Dispose()
        myClassKemasanHd = Nothing
    End Sub
    ''' <summary>
    ''' Same calculation as _HitungEmbalaceR, for the O row's code, quantity and price label, but
    ''' without the blank or numeric checks on the quantity.
    ''' </summary>
    Private Sub _HitungEmbalaceO()
        If Trim(AddNewRow_txtJumlahO.Text) = 0 Then AddNewRow_lblHargaKemasanO.Text = "0.00"
        Dim myClassKemasanHd As New KemasanHd
        With myClassKemasanHd
            .KdKemasan = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If .JenisHarga.Value = "1" Then
                    AddNewRow_lblHargaKemasanO.Text = Format(CDbl(.HargaSatuan.Value) * CDbl(AddNewRow_txtJumlahO.Text), "#,##0.00")
                Else
                    Dim myClassKemasanDt As New KemasanDt
                    With myClassKemasanDt
                        .KdKemas = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                        .Jumlah = CDbl(AddNewRow_txtJumlahO.Text)
                        If .SelectForHarga.Rows.Count > 0 Then
                            AddNewRow_lblHargaKemasanO.Text = Format(.Harga.Value, "#,##0.00")
                        Else
                            AddNewRow_lblHargaKemasanO.Text = "0.00"
                        End If
                    End With
                    myClassKemasanDt.Dispose()
                    myClassKemasanDt = Nothing
                End If
            Else
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End With
        myClassKemasanHd.Dispose()
        myClassKemasanHd = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Copies the trimmed Nminstansi of the code typed in txt into the second text box, or clears
    ''' it when the code has no record.
    ''' </summary>
    Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As TextBox)
        Dim objInstansi As New Instansi
        With objInstansi
            .Kdinstansi = Trim(txt.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lbl.Text = Trim(.Nminstansi.Value)
            Else
                lbl.Text = String.Empty
            End If
        End With
        objInstansi.Dispose()
        objInstansi = Nothing
    End Sub
    ''' <summary>
    ''' Sets the page controls from cekPosting. A posted transaction turns off recalculation, wires
    ''' Bayar to a payment popup and hides approve, save and delete. An unposted one turns
    ''' recalculation on, replaces the Bayar and Unposting click handlers with alerts and restores
    ''' the toolbar.
    ''' </summary>
    Sub _initToolbarAfterOpen()
        If cekPosting() Then
            btnReCalculate.Enabled = False
            ' Each query value is trimmed and URL-encoded, so a name containing spaces or '&'
            ' cannot break the query string.
            Dim urlBayar As String = UrlBase & "/byrBebas2.aspx?i=" & QueryValue(txtNoResep.Text) & "&jnjual=" & QueryValue(ddlJenisPenjualan.SelectedItem.Value) & "&nama=" & QueryValue(lbtnNamaPasien.Text) & "&jnpasien=" & QueryValue(ddlJenisPasien.SelectedItem.Value) & "&kdinstansi=" & QueryValue(lblKodePerusahaan.Text)
            ' The URL is escaped again for a JavaScript string literal, because it sits inside
            ' single quotes in the inline handler.
            btnBayar.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(urlBayar) & "','_byrBebas', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

            btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

            CommonFunction.ShowPanel(pnlposting, True)
            CSSToolbar.VisibleButton(CSSToolbarItem.tidApprove) = False
            CSSToolbar.VisibleButton(CSSToolbarItem.tidSave) = False
            CSSToolbar.VisibleButton(CSSToolbarItem.tidDelete) = False

        Else
            btnReCalculate.Enabled = True
            ' The old handler is removed first so that the alert replaces, rather than joins, the
            ' popup script set when the transaction was posted.
            btnBayar.Attributes.Remove("OnClick")
            btnBayar.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk melakukan pembayaran');return false;")
            btnUnposting.Attributes.Remove("OnClick")
            btnUnposting.Attributes.Add("Onclick", "javascript:alert('Anda harus posting transaksi untuk membatalkan posting');return false;")
            CommonFunction.ShowPanel(pnlposting, False)
            setToolbarVisibleButton()
        End If
    End Sub

    ''' <summary>
    ''' Trims a value and URL-encodes it. For example, "A &amp; B" becomes "A+%26+B".
    ''' </summary>
    Private Shared Function QueryValue(ByVal value As String) As String
        Return System.Web.HttpUtility.UrlEncode(Trim(value))
    End Function

#Region "Grid Sort"
    ''' <summary>
    ''' Clicking a new column sorts it ascending. Clicking the same column again flips the
    ''' direction, so two clicks on one column give "X asc" and then "X desc".
    ''' </summary>
    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand

        Dim sortexpression As String = Session("SortExp")
        Dim sortdir As String = Session("SortDir")

        If sortexpression <> e.SortExpression Then
            sortexpression = e.SortExpression
            sortdir = "asc"
        Else
            If sortdir = "asc" Then
                sortdir = "desc"
            Else
                sortdir = "asc"
            End If
        End If
        Session("SortExp") = sortexpression
        Session("SortDir") = sortdir
        BindDataGrid(sortexpression & " " & sortdir)
    End Sub

    ''' <summary>
    ''' Applies a non-empty sort to the DataView kept in Session and stores it back, so later binds
    ''' keep the order. An empty expression binds the view unchanged.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim obj As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            obj.Sort = sortExpression
            Session("DictatedDV") = obj

        End If
        gridResep.DataSource = obj
        gridResep.DataBind()

    End Sub
#End Region

#Region "Print Preview"

    ''' <summary>
    ''' Sends the preview for report code 89027 with the trimmed prescription number as its only
    ''' parameter. The text returned by UrlPrintPreview for the request host and "pharmacy" is
    ''' written straight into the response.
    ''' </summary>
    Private Sub btnCetakNotaResep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCetakNotaResep.Click
        Dim [myClass] As New DRAVANIX.Common.BussinessRules.MyReport
        With [myClass]
            .ReportCode = "89027"
            .AddParameters(txtNoResep.Text.Trim, False)
            Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
        End With
        [myClass].Dispose()
        [myClass] = Nothing

    End Sub


    ''' <summary>
    ''' Same as the nota handler, but with report code 89029.
    ''' </summary>
    Private Sub btnCetakSalinanResep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCetakSalinanResep.Click
        Dim [myClass] As New DRAVANIX.Common.BussinessRules.MyReport
        With [myClass]
            .ReportCode = "89029"
            .AddParameters(txtNoResep.Text.Trim, False)
            Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
        End With
        [myClass].Dispose()
        [myClass] = Nothing

    End Sub

    ''' <summary>
    ''' Repeats the two print handlers according to the selected radio value; any other value prints
    ''' nothing.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightPanelPrint.Click
        Select Case rdbCetakan.SelectedValue
            Case "ctkNotaResep"
                Dim [myClass] As New DRAVANIX.Common.BussinessRules.MyReport
                With [myClass]
                    .ReportCode = "89027"
                    .AddParameters(txtNoResep.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
                End With
                [myClass].Dispose()
                [myClass] = Nothing

            Case "ctkSalinanResep"
                Dim [myClass] As New DRAVANIX.Common.BussinessRules.MyReport
                With [myClass]
                    .ReportCode = "89029"
                    .AddParameters(txtNoResep.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
                End With
                [myClass].Dispose()
                [myClass] = Nothing

        End Select
    End Sub

#End Region

End Class
End Namespace
