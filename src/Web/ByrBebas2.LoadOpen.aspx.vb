' Shows a byrBebas payment and the resep it belongs to, filling the form from business-rule
' objects; nothing in this code saves data. On first load Page_Load checks access, fills the shift
' list and, when ReadQueryString returns True, loads the receipt through _OpenResep. On later
' postbacks it reapplies toolbar rights and re-reads the receipt to reset the coverage-limit and
' company fields. Entering a receipt number runs _OpenResep, which derives the patient, instansi,
' rounding and final amounts. Entering a payment number runs _Open, which calls _OpenResep first
' and then overwrites the form with the stored payment. The print link opens the KwitansiBebas
' report for the number in txtNobayar.
#Region " Code Behind "

Imports System
Imports System.ComponentModel
Imports System.Drawing

Imports DRAVANIX.Common

Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Medinfras

Imports Telerik.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlTypes

Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports

Namespace Web

    Partial Public Class byrBebas2
        Inherits PageBase


        ''' <summary>
        ''' Receipt number copied into txtNoResep on first load, but only when ReadQueryString
        ''' returns True.
        ''' </summary>
        Private _strNoResep As String

        ''' <summary>
        ''' Each lookup link button is paired with the textbox that its client-side dialog fills;
        ''' Page_Load wires the pairs by passing the textbox ClientID.
        ''' </summary>
        Protected WithEvents lBtnNoBayar As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtNobayar As System.Web.UI.WebControls.TextBox
        Protected WithEvents lBtnNoResep As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtNoResep As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtJnResep As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTipePasien As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtNama As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalPasien As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalInstansi As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalAwalPasien As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalAwalInstansi As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTAPasien As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTAInstansi As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtBayarPasien As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtBayarInstansi As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtPembayaranPasien_NominalPembulatan As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTanggal As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalPembayaranCash As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalKembalian As System.Web.UI.WebControls.TextBox
        ''' <summary>
        ''' Card slots 1 to 3 each have a card type, bank, number, date, amount and fee. Slot 4 has
        ''' no card type or date control, so _Open never fills those two for it.
        ''' </summary>
        Protected WithEvents listJenisKartu1 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents listBank1 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtNomorKartu1 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTglKartu1 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalBayarKartu1 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtFeeKartu1 As System.Web.UI.WebControls.TextBox
        Protected WithEvents listJenisKartu2 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents listBank2 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtNomorKartu2 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTglKartu2 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalBayarKartu2 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtFeeKartu2 As System.Web.UI.WebControls.TextBox
        Protected WithEvents listJenisKartu3 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents listBank3 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtNomorKartu3 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTglKartu3 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalBayarKartu3 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtFeeKartu3 As System.Web.UI.WebControls.TextBox
        Protected WithEvents listBank4 As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtNomorKartu4 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalBayarKartu4 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtFeeKartu4 As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtDiskon As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtPDiskon As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtKeterangan As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtPembayar As System.Web.UI.WebControls.TextBox
        Protected WithEvents lblNamaKasir As System.Web.UI.WebControls.TextBox
        Protected WithEvents lblTglUpdate As System.Web.UI.WebControls.TextBox
        Protected WithEvents CSSToolbar As CSSToolbar
        Protected WithEvents pnlBatal As System.Web.UI.WebControls.Panel
        Protected WithEvents pnlBanner As System.Web.UI.WebControls.Panel
        Protected WithEvents LbtnCetak As System.Web.UI.WebControls.LinkButton
        Protected WithEvents chkPiutang As System.Web.UI.WebControls.CheckBox
        Protected WithEvents lbtnKdPerusahaan As System.Web.UI.WebControls.LinkButton
        Protected WithEvents txtKdPerusahaan As System.Web.UI.WebControls.TextBox
        Protected WithEvents lblNmPerusahaan As System.Web.UI.WebControls.Label
        Protected WithEvents txtCoverageLimit As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalBayarVoucher As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtGratisVoucher As System.Web.UI.WebControls.TextBox
        Protected WithEvents lBtnUpdatePenjamin As System.Web.UI.WebControls.Button
        Protected WithEvents txtPembayaranPasien_Akhir As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtPembayaranInstansi_Akhir As System.Web.UI.WebControls.TextBox
        Protected WithEvents txtTotalTagihan As System.Web.UI.WebControls.TextBox
        Protected WithEvents ddlShift As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtJam As System.Web.UI.WebControls.TextBox

        ''' <summary>
        ''' On postback this handler only refreshes toolbar rights and the coverage/company fields.
        ''' On first load it builds the whole screen. In both cases it registers the
        ''' change-calculation script at the end.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            'set awal
            If IsPostBack Then

                ' The toolbar rights are set again on every postback, and the group and menu must
                ' be assigned before setAuthorizationToolbar is called.
                Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
                Me.CSSToolbar.MenuID = Me.MODULE_ID.Trim
                Me.CSSToolbar.setAuthorizationToolbar()


                setToolbarVisibleButton()

                'enable textbox coverageLimit
                Dim oByrBebas As New DRAVANIX.BussinessRules.byrBebas
                With oByrBebas
                    ' The receipt is looked up by the current textbox value. An empty or unknown
                    ' number falls through to the branch that clears the coverage and company
                    ' fields.
                    .Noresep = New SqlString(txtNoResep.Text)
                    If .SelectOne_ForBayarBebas.Rows.Count > 0 Then

                        ' Or evaluates both sides, so the setting lookup runs even when the
                        ' payment number starts with P. Either condition unlocks the coverage
                        ' limit and marks the payment as receivable.
                        If Microsoft.VisualBasic.Left(txtNobayar.Text, 1).Equals("P") Or .TipePasien.Value.Trim = Methods.GetSettingParameter("kdpasieninstansi", HisConfiguration.AppId) Then
                            'tipe pasien insentif then enable coverage Limit
                            txtCoverageLimit.Enabled = True
                            'tampilkan data nama instansi
                            txtKdPerusahaan.Text = .kdperusahaan.Value.Trim
                            ' Fills lblNmPerusahaan from the company code that was just written
                            ' into txtKdPerusahaan.
                            _OpenInstansi(txtKdPerusahaan, lblNmPerusahaan)
                            chkPiutang.Checked = True
                            txtTipePasien.Text = .TipePasien.Value.Trim
                        Else
                            ' For any other patient type the coverage limit is forced back to 0.00
                            ' and the company fields are cleared and locked. The patient type is
                            ' still shown.
                            txtCoverageLimit.Enabled = False
                            txtCoverageLimit.Text = "0.00"
                            txtKdPerusahaan.Text = String.Empty
                            lblNmPerusahaan.Text = String.Empty
                            chkPiutang.Checked = False
                            txtKdPerusahaan.Enabled = False
                            txtTipePasien.Text = .TipePasien.Value.Trim
                        End If
                    Else
                        ' When no receipt is found, the same fields are reset, but txtTipePasien
                        ' keeps whatever it held before.
                        txtCoverageLimit.Enabled = False
                        txtCoverageLimit.Text = "0.00"
                        txtKdPerusahaan.Text = String.Empty
                        lblNmPerusahaan.Text = String.Empty
                        chkPiutang.Checked = False
                        txtKdPerusahaan.Enabled = False
                    End If
                End With

            Else
                ' The form is reset before the access check, so a denied request still starts from
                ' a blank screen.
                prepareScreen(False)

                ' When the indexer returns False for MODULE_ID, the exception ends the request
                ' before any data is loaded.
                If Not Me(MODULE_ID) Then
                    Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
                End If

                'isi control combo ddlShift
                CommonFunction.SetDropDownLisToStdData(ddlShift, "SHIFT", False)

                ' When this returns True, the banner is hidden and the receipt named by
                ' _strNoResep is opened. Otherwise the form stays empty.
                Dim findData As Boolean = ReadQueryString()
                If findData Then
                    CommonFunction.ShowPanel(Me.pnlBanner, False)
                    'set NO REG
                    txtNoResep.Text = Me._strNoResep

                    'cek apakah ada record
                    _OpenResep()
                Else
                    prepareScreen(False)


                End If

                ' Runs after the receipt has been loaded, so it sees the field state that
                ' _OpenResep left behind.
                setToolbarVisibleButton()

                ' Each script receives the client id of its target textbox, so the dialog can
                ' write the chosen value back into the right input.
                lBtnNoResep.Attributes.Add("OnClick", [String].Format("ShowDialogResepBayarBebas('{0}');", Me.txtNoResep.ClientID))
                lBtnNoBayar.Attributes.Add("OnClick", [String].Format("ShowDialogBayarBebas('{0}');", Me.txtNobayar.ClientID))
                lbtnKdPerusahaan.Attributes.Add("OnClick", [String].Format("ShowDialogPerusahaan('{0}');", Me.txtKdPerusahaan.ClientID))
                ' The receipt number is read from the textbox when the button is clicked, not when
                ' the page is rendered. A number typed after the page loads is therefore the one
                ' sent to UpdatePenjamin.aspx.
                lBtnUpdatePenjamin.Attributes.Add("OnClick", "javascript:NewWindow('" & Me.UrlBase & "/secure/Transaksi/Pelayanan/PembayaranResep/ByrResep/UpdatePenjamin.aspx?nr=' + document.getElementById('" & txtNoResep.ClientID & "').value + '', '_updatepenjamin', 900, 550, 'no', 'no', 'no');")
                ' Binding happens once, on first load, after all the controls above have been
                ' filled.
                Me.DataBind()
            End If


            ' This runs outside the IsPostBack test, so the script block is registered on every
            ' request.
            Page.RegisterClientScriptBlock("hitungkembalian", JSHitungKembalian())
        End Sub


        Private Sub txtNobayar_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNobayar.TextChanged

            ' Loads the payment for the newly entered number as the current record. Setting Text
            ' from code raises no TextChanged event, so only user edits reach this handler.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged

            _OpenResep()
            ' The coverage handler is called directly because the coverage text set inside
            ' _OpenResep does not fire its own TextChanged event.
            txtCoverageLimit_TextChanged(Nothing, Nothing)
        End Sub

        Private Sub lBtnCetak_Click(sender As Object, e As EventArgs) Handles LbtnCetak.Click

            If txtNobayar IsNot Nothing Then
                ' The number is URL-encoded first, for the query string. It is then escaped for
                ' JavaScript, because it sits inside a single-quoted string literal in the written
                ' script.
                Dim strNoBayar As String = System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(txtNobayar.Text.Trim))

                ' The report URL is built from the host of the current request plus
                ' HisConfiguration.ReportsFolder. The window is opened through an inline script
                ' written to the response.
                Response.Write("<script language=javascript>" _
                        & "window.open(" & "'http://" & Context.Request.Url.Host & HisConfiguration.ReportsFolder.Trim & "fm_/asp/KwitansiBebas.asp?n=" _
                        & strNoBayar & "','kwitansibebas','status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
            End If
        End Sub

        ''' <summary>
        ''' Reads the receipt named in txtNoResep and derives the displayed amounts. A missing
        ''' receipt resets the form through prepareScreen(False).
        ''' </summary>
        Private Sub _OpenResep()

            Dim oByrBebas As New DRAVANIX.BussinessRules.byrBebas
            With oByrBebas
                .Noresep = New SqlString(txtNoResep.Text)
                If .SelectOne_ForBayarBebas.Rows.Count > 0 Then
                    txtNama.Text = .nama.Value.Trim
                    ' The patient total starts equal to the receipt amount, in both the
                    ' original-amount and the TA fields.
                    txtTotalAwalPasien.Text = Format(.amount.Value, "#,##0.00")
                    txtTAPasien.Text = Format(.amount.Value, "#,##0.00")

                    txtTotalAwalInstansi.Text = Format(.AmountInstansi.Value, "#,##0.00")
                    txtTAInstansi.Text = Format(.AmountInstansi.Value, "#,##0.00")

                    txtBayarPasien.Text = Format(.PembayaranPasien.Value, "#,##0.00")
                    txtBayarInstansi.Text = Format(.PembayaranInstansi.Value, "#,##0.00")

                    ' The rounding term is Pembulatan(amount) minus amount. For example, if
                    ' Pembulatan turned 10,050 into 10,100, the term shown would be 50.00.
                    txtPembayaranPasien_NominalPembulatan.Text = Format((Pembulatan(.amount.Value) - .amount.Value), "#,##0.00")
                    txtPembayar.Text = .nama.Value.Trim
                    txtJnResep.Text = .jnresep.Value.Trim
                    txtTipePasien.Text = .TipePasien.Value.Trim
                    ' Final patient payment = amount - discount + rounding term. With an amount of
                    ' 10,050, a discount of 500 and a rounding term of 50, it gives 9,600.00.
                    ' txtDiskon must hold text that CDec can convert, otherwise this line raises.
                    txtPembayaranPasien_Akhir.Text = Format((.amount.Value - CDec(txtDiskon.Text.Trim)) + (Pembulatan(.amount.Value) - .amount.Value), "#,##0.00")
                    txtPembayaranInstansi_Akhir.Text = Format(.AmountInstansi.Value, "#,##0.00")
                    ' The total bill is the patient and instansi amounts added together. For
                    ' example, 80,000 + 20,000 gives 100,000.00.
                    txtTotalTagihan.Text = Format(.amount.Value + .AmountInstansi.Value, "#,##0.00")

                    ' This test reads txtTipePasien right after it was filled from the receipt, so
                    ' it checks the loaded patient type and not an older value.
                    If Microsoft.VisualBasic.Left(txtNobayar.Text, 1).Equals("P") Or txtTipePasien.Text.Trim.Equals(Methods.GetSettingParameter("kdpasieninstansi", HisConfiguration.AppId)) Then
                        'tipe pasien insentif then enable coverage Limit
                        txtCoverageLimit.Enabled = True
                        ' The coverage limit becomes editable but restarts at 0.00 each time the
                        ' receipt is reloaded.
                        txtCoverageLimit.Text = Format(0, "#,##0.00")
                        'tampilkan data nama instansi
                        txtKdPerusahaan.Text = .kdperusahaan.Value.Trim
                        chkPiutang.Checked = True
                        lblNmPerusahaan.Text = .NmPerusahaan.Value.Trim

                    Else
                        ' The second patient type uses the kdjmbayarins setting, read with the
                        ' fixed application id "RS_" instead of HisConfiguration.AppId.
                        If txtTipePasien.Text.Trim.Equals(Methods.GetSettingParameter("kdjmbayarins", "RS_")) Then
                            ' The instansi share is moved onto the patient. With an amount of
                            ' 80,000 and an instansi amount of 20,000, the patient total becomes
                            ' 100,000.00 and the instansi total 0.00.
                            txtTotalPasien.Text = Format(.amount.Value + .AmountInstansi.Value, "#,##0.00")
                            txtTotalInstansi.Text = Format(0, "#,##0.00")
                            ' The insurer share moves onto the patient, and the rounding term is
                            ' computed from the combined total.
                            Dim totalBersama As Decimal = .amount.Value + .AmountInstansi.Value
                            Dim nominalPembulatan As Decimal = Pembulatan(totalBersama) - totalBersama
                            txtPembayaranPasien_NominalPembulatan.Text = Format(nominalPembulatan, "#,##0.00")
                            ' This replaces the final payment computed above, now using the
                            ' combined total. Example: 100,000 - 0 discount + rounding term.
                            txtPembayaranPasien_Akhir.Text = Format((totalBersama - CDec(txtDiskon.Text.Trim)) + nominalPembulatan, "#,##0.00")
                            txtPembayaranInstansi_Akhir.Text = Format(0, "#,##0.00")

                            txtCoverageLimit.Enabled = False
                            txtCoverageLimit.Text = Format(0, "#,##0.00")

                            ' The company code and name remain visible for this type, but the
                            ' payment is not marked as receivable.
                            txtKdPerusahaan.Text = .kdperusahaan.Value.Trim
                            chkPiutang.Checked = False
                            lblNmPerusahaan.Text = .NmPerusahaan.Value.Trim
                        Else
                            ' Every other patient type gets a zero, locked coverage limit and
                            ' empty company fields.
                            txtCoverageLimit.Enabled = False
                            txtCoverageLimit.Text = "0.00"
                            txtKdPerusahaan.Text = String.Empty
                            lblNmPerusahaan.Text = String.Empty
                            chkPiutang.Checked = False
                            txtKdPerusahaan.Enabled = False
                        End If
                    End If

                    ''bila pasien punya piutang,setelah dibayar tombol update penjamin di nonaktifkan
                    If cekbayar(txtNoResep.Text.Trim) Then
                        lBtnUpdatePenjamin.Enabled = False
                    Else
                        lBtnUpdatePenjamin.Enabled = True
                    End If

                Else
                    'textbox detail dikosongkan
                    prepareScreen(False)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Loads a stored payment by txtNobayar and shows it read-only. The toolbar and print link
        ''' are set from its void flag and transaction code. A missing record resets the form.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

            '--------------------------------
            ' 1. hide panel, show panel buat display
            '--------------------------------
            prepareScreen(True)

            ' A new business object is created for each load. Only NoBayar is set before SelectOne
            ' runs.
            Dim oByrBebas As New DRAVANIX.BussinessRules.byrBebas
            oByrBebas.NoBayar = New SqlString(txtNobayar.Text)

            With oByrBebas
                '--------------------------------
                ' cek apakah ada record
                '--------------------------------
                If .SelectOne(recStatus).Rows.Count > 0 Then

                    ''-------cek apakah sudah dibayar atau belum
                    txtNoResep.ReadOnly = True
                    ' The receipt number comes from the payment record, so the _OpenResep call
                    ' just below reads the receipt tied to this payment.
                    txtNoResep.Text = .Noresep.Value.Trim
                    ' _OpenResep runs before the stored values are written. Fields both of them
                    ' set, such as the rounding term and the payer, end up with the stored payment
                    ' values.
                    _OpenResep()

                    'transaksi ini dibayar pada tanggal
                    txtNobayar.Text = .NoBayar.Value.Trim
                    ' Dates on this form are shown as day-month-year.
                    txtTanggal.Text = Format(.Tglbayar.Value, "dd-MM-yyyy")
                    chkPiutang.Enabled = False
                    ' Code T marks the payment as receivable only when the payment number starts
                    ' with P. Code P always marks it. Any other code leaves the checkbox as
                    ' _OpenResep set it.
                    If .Kdtrans.Value = "T" Then
                        If Microsoft.VisualBasic.Left(txtNobayar.Text.Trim, 1).Equals("P") Then
                            chkPiutang.Checked = True
                        Else
                            chkPiutang.Checked = False
                        End If

                    ElseIf .Kdtrans.Value = "P" Then
                        chkPiutang.Checked = True
                    End If

                    'mendapatkan coverage limit
                    Dim resepHd As New DRAVANIX.BussinessRules.resepBebasHd

                    resepHd.Noresep = txtNoResep.Text
                    ' The coverage limit is read from the receipt header instead of from the
                    ' payment record.
                    resepHd.GetCoverageLimit()

                    ' CDec converts the value and it is then assigned as text, without the
                    ' "#,##0.00" format used for the other amounts.
                    txtCoverageLimit.Text = CDec(resepHd.CoverageLimit)
                    ' Called directly so the coverage handler sees the stored limit, because
                    ' assigning Text from code raises no event.
                    txtCoverageLimit_TextChanged(Nothing, Nothing)

                    '' coverage pasien Insentif tidak bisa dirubah dihalaman detail pembayaran
                    txtCoverageLimit.Enabled = False

                    ' Bayar1 holds the cash part, and Bayar2 to Bayar5 are the amounts for card
                    ' slots 1 to 4.
                    txtTotalPembayaranCash.Text = Format(.Bayar1.Value, "#,##0.00")
                    txtTotalKembalian.Text = Format(.Selisih.Value, "#,##0.00")

                    txtNomorKartu1.Text = .Nokartu1.Value.Trim
                    txtTglKartu1.Text = Format(.Tglkartu1.Value, "dd-MM-yyyy")
                    txtTotalBayarKartu1.Text = Format(.Bayar2.Value, "#,##0.00")
                    txtFeeKartu1.Text = Format(.FeeKartu1.Value, "#,##0.00")

                    txtNomorKartu2.Text = .Nokartu2.Value.Trim
                    txtTglKartu2.Text = Format(.Tglkartu2.Value, "dd-MM-yyyy")
                    txtTotalBayarKartu2.Text = Format(.Bayar3.Value, "#,##0.00")
                    txtFeeKartu2.Text = Format(.FeeKartu2.Value, "#,##0.00")

                    txtNomorKartu3.Text = .Nokartu3.Value.Trim
                    txtTglKartu3.Text = Format(.Tglkartu3.Value, "dd-MM-yyyy")
                    txtTotalBayarKartu3.Text = Format(.Bayar4.Value, "#,##0.00")
                    txtFeeKartu3.Text = Format(.FeeKartu3.Value, "#,##0.00")

                    txtNomorKartu4.Text = .Nokartu4.Value.Trim
                    txtTotalBayarKartu4.Text = Format(.Bayar5.Value, "#,##0.00")
                    txtFeeKartu4.Text = Format(.FeeKartu4.Value, "#,##0.00")

                    ' The stored discount amount is shown. The percentage field is reset to 0.00,
                    ' not restored from the record.
                    txtDiskon.Text = Format(.Diskon.Value, "#,##0.00")
                    txtPDiskon.Text = "0.00"
                    txtKeterangan.Text = .Keterangan.Value.Trim

                    txtTotalBayarVoucher.Text = Format(.Voucher.Value, "#,##0.00")
                    txtGratisVoucher.Text = Format(.gratisvoucher.Value, "#,##0.00")
                    ' The stored rounding term replaces the one _OpenResep derived from the
                    ' receipt amount.
                    txtPembayaranPasien_NominalPembulatan.Text = Format(.Pembulatan.Value, "#,##0.00")

                    ' The shift and time are trimmed before use, so trailing padding in the stored
                    ' values does not block matching the list item.
                    CommonFunction.SelectListItem(ddlShift, .Shift.Trim)
                    txtJam.Text = .Jam.Trim

                    'show all formula hitung pelunasan
                    initFields()

                    '==================================
                    '--------------------------------
                    ' fields headers detail
                    '--------------------------------
                    Try
                        ' VISA/MASTER/AMEX/ETC
                        CommonFunction.SelectListItem(listJenisKartu1, .Kartu1.Value)
                    Catch
                    End Try

                    ' An exception from selecting one list item is ignored, so the remaining lists
                    ' and fields still load.
                    Try
                        ' BCA/BII/DANAMN/ETC
                        CommonFunction.SelectListItem(listBank1, .Bank1.Value)
                    Catch
                    End Try

                    Try
                        ' VISA/MASTER/AMEX/ETC
                        CommonFunction.SelectListItem(listJenisKartu2, .Kartu2.Value)
                    Catch
                    End Try

                    Try
                        ' BCA/BII/DANAMN/ETC
                        CommonFunction.SelectListItem(listBank2, .Bank2.Value)
                    Catch
                    End Try

                    Try
                        ' VISA/MASTER/AMEX/ETC
                        CommonFunction.SelectListItem(listJenisKartu3, .Kartu3.Value)
                    Catch
                    End Try

                    Try
                        ' BCA/BII/DANAMN/ETC
                        CommonFunction.SelectListItem(listBank3, .Bank3.Value)
                    Catch
                    End Try

                    Try
                        ' BCA/BII/DANAMN/ETC
                        CommonFunction.SelectListItem(listBank4, .Bank4.Value)
                    Catch
                    End Try

                    ' The payer, cashier and last-update date come from the stored payment,
                    ' replacing the payer name that _OpenResep put there.
                    txtPembayar.Text = .Pembayar.Value.Trim
                    lblNamaKasir.Text = .Updater.Value.Trim
                    lblTglUpdate.Text = Format(.Lupdate.Value, "dd-MM-yyyy")

                    ' The same check as in _OpenResep runs again here, so the update-guarantor
                    ' button reflects the receipt after the payment has been loaded.
                    If cekbayar(txtNoResep.Text.Trim) Then
                        lBtnUpdatePenjamin.Enabled = False
                    Else
                        lBtnUpdatePenjamin.Enabled = True
                    End If

                    '----cek kalo pembayaran ini dah dibatalkan,maka menu pendaftaran tidak aktif
                    If .Batal.Value Then
                        ' A voided payment hides Save and Void whatever the user's rights are,
                        ' shows the void panel and disables printing.
                        Me.CSSToolbar.VisibleButton(CSSToolbarItem.tidSave) = False
                        Me.CSSToolbar.VisibleButton(CSSToolbarItem.tidVoid) = False
                        pnlBatal.Visible = True
                        LbtnCetak.Enabled = False
                    Else

                        'jika transaksi ini telah dibayarkan maka button deleted disable
                        Me.CSSToolbar.VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID)
                        ' For a payment that is not voided, Save and Void follow the user's edit
                        ' and delete rights on this module.
                        Me.CSSToolbar.VisibleButton(CSSToolbarItem.tidVoid) = AllowDelete(MODULE_ID)

                        pnlBatal.Visible = False

                        If .Kdtrans.Value = "T" Then
                            ' Printing is enabled only for transaction code T. Code P, or any
                            ' other code, disables it.
                            LbtnCetak.Enabled = True
                        Else
                            LbtnCetak.Enabled = False
                        End If
                    End If

                Else
                    ' When no payment matches the number, the form is cleared just as a missing
                    ' receipt clears it in _OpenResep.
                    prepareScreen(False)
                End If
            End With
            ' The reference is dropped once all values have been copied into the controls.
            oByrBebas = Nothing
        End Sub

    End Class

End Namespace

#End Region
