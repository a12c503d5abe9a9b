' Runs a cashier payment screen whose payment record is linked to a prescription number and code.
' It resets and refills the form, picks the shift from the current time, works out rounding,
' change and card fees, and checks card and bank choices before saving. All working state lives in
' the form controls. The payment number in txtNobayar identifies the record that unposting and
' print-marking act on. Rounding is done on the server through the Pembulatan business object, and
' is also emitted as a client-side getPembulatan script built from the rounding table rows. The
' toolbar handler is the entry point for new, open, next/previous, void and save.
Imports System.Data.SqlTypes
Imports System.Web
Imports DRAVANIX.BussinessRules.DataAccess
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.SqlHelper
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.BussinessRules.SystemMaintenance
Imports DRAVANIX.BussinessRules.MTX
Imports System.Text
Imports System.Web.UI

Namespace Web
Partial Public Class byrBebas2
    Inherits PageBase

#Region "Global Declaration"
#End Region

#Region "Controls"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Undoes a payment. It loads the payment by the number in txtNobayar, then clears the paid
    ''' flag on the history record that matches the loaded prescription number and code. If the
    ''' payment is not found, nothing is changed and only the objects are disposed.
    ''' </summary>
    Private Sub _doUnPosting()
        Dim myClassHstResepHead As New byrBebas
        Dim myClassHstResepHist As HistoryResep
        Dim myBool As Boolean
        With myClassHstResepHead
            .NoBayar = New SqlString(txtNobayar.Text.Trim)

            ' The prescription number, code and patient type read below come from this lookup, so
            ' they are used only when it returns a row.
            If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                myClassHstResepHist = New HistoryResep
                With myClassHstResepHist
                    .NoResep = New SqlString(myClassHstResepHead.Noresep.Value.Trim)
                    .KdResep = New SqlString(myClassHstResepHead.KdResep.Value.Trim)
                    .Bayar = New SqlBoolean(False)
                    .Lupdate1 = New SqlDateTime(Date.Now)
                    .Updater = New SqlString(LoggedOnUserID.Trim())
                    myBool = .UpdateBayar
                    ' The receivable is removed only when clearing the paid flag succeeded and the
                    ' payment number starts with "P". For example, "P0001" qualifies and "K0001"
                    ' does not. Plain And evaluates both sides, so the prefix is read even when
                    ' the update failed.
                    If myBool = True And Left(myClassHstResepHead.NoBayar.Value.Trim, 1).Equals("P") Then
                        ' The comparison is exact and case-sensitive. Only the stored patient type
                        ' is trimmed, not the setting value, and a match selects the institution
                        ' receivable rather than the personal one.
                        If myClassHstResepHead.TipePasien.Value.Trim.Equals(DRAVANIX.Common.Methods.GetSettingParameter("kdpasieninstansi", DRAVANIX.Common.HisConfiguration.AppId)) Then
                            myClassHstResepHead.DeletePiutang()
                        Else
                            myClassHstResepHead.DeletePiutangPribadi()
                        End If
                    End If
                    .Dispose()
                End With
                myClassHstResepHist = Nothing
            End If
        End With
        myClassHstResepHead.Dispose()
        myClassHstResepHead = Nothing
    End Sub
    ''' <summary>
    ''' Zero-pads the hour and minute, so 9:05 becomes "09:05". This fixed width matters because
    ''' prepareScreen compares the time as a string, and an unpadded "9:05" would sort after
    ''' "17:00".
    ''' </summary>
    Private Sub Jam_Bayar()
        Dim Jam As String = Convert.ToString(IIf(Convert.ToString(Date.Now.Hour).Length = 1, "0" & Convert.ToString(Date.Now.Hour), Convert.ToString(Date.Now.Hour)))
        Dim Min As String = Convert.ToString(IIf(Convert.ToString(Date.Now.Minute).Length = 1, "0" & Convert.ToString(Date.Now.Minute), Convert.ToString(Date.Now.Minute)))
        txtJam.Text = Jam & ":" & Min
    End Sub


    ''' <summary>
    ''' Creates a fresh rounding business object for each call and disposes it before returning the
    ''' rounded value.
    ''' </summary>
    Private Function Pembulatan(ByVal Nominal As Decimal) As Decimal
        Dim BusinessPembulatan As New Pembulatan
        Dim NilaiBulat As Decimal = BusinessPembulatan.GetRoundValue(Nominal)
        BusinessPembulatan.Dispose()
        BusinessPembulatan = Nothing
        Return NilaiBulat
    End Function

    ''' <summary>
    ''' Emits a JavaScript getPembulatan function. It copies every rounding row into parallel
    ''' upto/pemb arrays and sets max to the largest upto. The function takes the remainder of the
    ''' amount modulo max, finds the first upto not below that remainder, and replaces the remainder
    ''' with that row's pemb. Example with rows (499, 0) and (1000, 1000): 12,300 leaves remainder
    ''' 300, which hits row 0 and gives 12,000. 12,700 leaves remainder 700, which hits row 1 and
    ''' gives 13,000.
    ''' </summary>
    Public Function JSHitungKembalian() As String
        Dim MaxUpto As Decimal
        Dim BusinessPembulatan As Pembulatan
        Dim Script As New StringBuilder
        Script.Append("<SCRIPT language='JavaScript'>")
        Script.Append("function getPembulatan(nominal)")
        Script.Append("{")
        Script.Append("    var max;")
        Script.Append("    var vsisa;")
        Script.Append("    var counter;")
        BusinessPembulatan = New Pembulatan
        Dim dtPembulatan As DataTable = BusinessPembulatan.SelectAll
        Script.Append("    var upto = new Array();")
        Script.Append("    var pemb = new Array();")
        MaxUpto = 0
        Dim i As Integer
        ' The array index follows table order, and the script takes the first upto that covers the
        ' remainder, so the rows must come back in ascending upto order.
        For i = 0 To dtPembulatan.Rows.Count - 1
            If MaxUpto < CDec(dtPembulatan.Rows(i)("upto")) Then MaxUpto = CDec(dtPembulatan.Rows(i)("upto"))
            Script.Append("    upto[" & CStr(i) & "] = " & CStr(dtPembulatan.Rows(i)("upto")) & ";")
            Script.Append("    pemb[" & CStr(i) & "] = " & CStr(dtPembulatan.Rows(i)("nominal")) & ";")
        Next
        BusinessPembulatan.Dispose()
        BusinessPembulatan = Nothing
        Script.Append("    max=" & MaxUpto.ToString() & ";")
        Script.Append("    vsisa=(nominal % max);")
        ' With no rows, max is 0 and the modulo gives NaN in JavaScript, but this branch returns
        ' the amount unchanged before that value is used.
        Script.Append("    if(upto.length < 1)")
        Script.Append("    {")
        Script.Append("        return nominal;")
        Script.Append("    }")
        Script.Append("    else")
        Script.Append("    {")
        Script.Append("        counter = 0;")
        Script.Append("        pembulatan = 0;")
        ' The remainder is always below max and max is one of the upto values, so for a
        ' non-negative amount this loop stops inside the array.
        Script.Append("        while(upto[counter] < vsisa){counter++;}")
        Script.Append("        return (nominal - vsisa + pemb[counter]);")
        Script.Append("    }")
        Script.Append("}")
        Script.Append("</SCRIPT>")
        Return Script.ToString()
    End Function

    ''' <summary>
    ''' Computes change. The bill is the patient total minus discount and voucher. The rounding
    ''' difference is the rounded bill minus that bill. Change is what was paid in cash plus the
    ''' four card amounts, above the unrounded bill. Every amount field must hold a number, because
    ''' CDec throws otherwise.
    ''' </summary>
    Private Sub HitungKembalian()
        Dim GrantTotalCashOnly As Decimal = CDec(txtTotalPasien.Text.Trim)
        Dim Diskon As Decimal = CDec(txtDiskon.Text.Trim)
        Dim Voucher As Decimal = CDec(txtTotalBayarVoucher.Text.Trim)

        Dim GrandTotalFix, TotalAktualTagihan As Decimal
        GrandTotalFix = GrantTotalCashOnly - Diskon - Voucher
        TotalAktualTagihan = Pembulatan(GrandTotalFix)
        Dim PembulatanValue As Decimal = TotalAktualTagihan - GrandTotalFix

        Dim totalCash As Decimal = CDec(txtTotalPembayaranCash.Text.Trim)
        Dim totallBayarKartu1 As Decimal = CDec(txtTotalBayarKartu1.Text.Trim)
        Dim totallBayarKartu2 As Decimal = CDec(txtTotalBayarKartu2.Text.Trim)
        Dim totallBayarKartu3 As Decimal = CDec(txtTotalBayarKartu3.Text.Trim)
        Dim totallBayarKartu4 As Decimal = CDec(txtTotalBayarKartu4.Text.Trim)
        Dim SisaTagihan As Decimal = 0
        ' The excess is measured against the unrounded bill first. The rounding difference is only
        ' taken off when the conditions below hold.
        SisaTagihan = (totalCash + totallBayarKartu1 + totallBayarKartu2 + totallBayarKartu3 + totallBayarKartu4) - GrandTotalFix
        If SisaTagihan > 0 Then
            ' Rounding is applied only when some cash was given and all payments cover the rounded
            ' bill. Example: a bill of 12,300 rounded to 12,500 with 20,000 cash gives an excess
            ' of 7,700, change of 7,500 and a rounding field of 200. A negative difference from
            ' rounding down would raise the change instead.
            If totalCash > 0 And ((totalCash + totallBayarKartu1 + totallBayarKartu2 + totallBayarKartu3 + totallBayarKartu4) >= TotalAktualTagihan) Then
                txtPembayaranPasien_NominalPembulatan.Text = Format(PembulatanValue, "#,##0.00")
                SisaTagihan = SisaTagihan - PembulatanValue
            End If
        End If
        ' Without an excess, for instance when a card pays the exact bill, change shows "0.00" and
        ' the rounding field keeps whatever it held before.
        If SisaTagihan > 0 Then
            txtTotalKembalian.Text = Format(SisaTagihan, "#,##0.00")
        Else
            txtTotalKembalian.Text = "0.00"
        End If

    End Sub

    ''' <summary>
    ''' The query key "i" supplies the prescription number. A missing parameter trims to an empty
    ''' string, so the function returns False rather than failing.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        _strNoResep = Request.QueryString("i")
        Return Len(Trim(_strNoResep)) > 0
    End Function
    ''' <summary>
    ''' Three slots get both card-type and bank lists, filled from the standard-data groups named by
    ''' the fldjncard and fldbank settings. The fourth slot gets only a bank list, because its card
    ''' type comes from a setting in HitungFeeKartu.
    ''' </summary>
    Private Sub initFields()
        CommonFunction.SetDropDownLisToStdData(listJenisKartu1, GetSettingParameter("fldjncard", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listBank1, GetSettingParameter("fldbank", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listJenisKartu2, GetSettingParameter("fldjncard", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listBank2, GetSettingParameter("fldbank", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listJenisKartu3, GetSettingParameter("fldjncard", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listBank3, GetSettingParameter("fldbank", HisConfiguration.AppId), True)
        CommonFunction.SetDropDownLisToStdData(listBank4, GetSettingParameter("fldbank", HisConfiguration.AppId), True)
    End Sub
    ''' <summary>
    ''' Resets the form for a new entry. IsOpen = True keeps the payment number so an opened record
    ''' can be shown again.
    ''' </summary>
    Private Sub prepareScreen(Optional ByVal IsOpen As Boolean = False)
        If Not IsOpen Then 'Kalau Bukan IsOpen
            txtNobayar.Text = String.Empty
        End If
        ' This must run before txtNoResep is cleared further down, because it checks the
        ' prescription number still on screen.
        If cekbayar(txtNoResep.Text.Trim) = True Then
            lBtnUpdatePenjamin.Enabled = False
        Else
            lBtnUpdatePenjamin.Enabled = True
        End If
        ' The Void and Save buttons follow the user's delete and edit rights for this module.
        CSSToolbar.VisibleButton(CSSToolbarItem.tidVoid) = AllowDelete(MODULE_ID)
        CSSToolbar.VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID)
        pnlBatal.Visible = False
        pnlKonfirmasiPiutang.Visible = False
        pnlVoid.Visible = False
        LbtnCetak.Enabled = False
        chkPiutang.Enabled = True
        chkPiutang_CheckedChanged(Nothing, Nothing)
        txtNoResep.ReadOnly = False
        initFields()
        txtNoResep.Text = String.Empty
        txtJnResep.Text = String.Empty
        txtTipePasien.Text = String.Empty
        txtNama.Text = String.Empty
        txtTotalPasien.Text = "0.00"
        txtTotalInstansi.Text = "0.00"
        txtPembayaranPasien_NominalPembulatan.Text = "0.00"
        txtPembayaranPasien_Akhir.Text = "0.00"
        txtPembayaranInstansi_Akhir.Text = "0.00"
        txtTotalTagihan.Text = "0,00"
        txtTanggal.Text = Format(Date.Now, "dd-MM-yyyy")
        txtTotalPembayaranCash.Text = "0.00"
        txtTotalKembalian.Text = "0.00"
        txtNomorKartu1.Text = String.Empty
        txtTglKartu1.Text = String.Empty
        txtTotalBayarKartu1.Text = "0.00"
        txtNomorKartu2.Text = String.Empty
        txtTglKartu2.Text = String.Empty
        txtTotalBayarKartu2.Text = "0.00"

        txtNomorKartu3.Text = String.Empty
        txtTglKartu3.Text = String.Empty
        txtTotalBayarKartu3.Text = "0.00"
        txtNomorKartu4.Text = String.Empty
        txtTotalBayarKartu4.Text = "0.00"
        txtDiskon.Text = "0.00"
        txtPDiskon.Text = "0.00"
        txtKeterangan.Text = String.Empty
        txtPembayar.Text = String.Empty
        lblNamaKasir.Text = LoggedOnUserID
        lblTglUpdate.Text = Format(Date.Now, "dd-MM-yyyy")
        txtCoverageLimit.Text = "0.00"
        txtTotalTagihan.Text = "0.00"
        txtTotalAwalPasien.Text = "0.00"
        txtTotalAwalInstansi.Text = "0.00"
        txtBayarPasien.Text = "0.00"
        txtBayarInstansi.Text = "0.00"
        txtSisaPasien.Text = "0.00"
        txtSisaInstansi.Text = "0.00"
        txtKdPerusahaan.Text = String.Empty
        lblNmPerusahaan.Text = String.Empty
        txtTotalBayarVoucher.Text = "0.00"
        txtTotalBayarVoucher.ReadOnly = False
        txtGratisVoucher.Text = "0.00"

        txtFeeKartu1.Text = "0.00"
        txtFeeKartu2.Text = "0.00"
        txtFeeKartu3.Text = "0.00"
        txtFeeKartu4.Text = "0.00"
        ' Jam_Bayar has to fill txtJam first, because the shift choice below reads it.
        Jam_Bayar()
        Dim Values As New DRAVANIX.Common.SetVar
        Dim JamBayar As String = txtJam.Text.Trim
        ' Each shift key gives a boundary time under the "FM_" prefix and a list value under
        ' "RS_". Morning covers the time from the morning start to the afternoon start, and
        ' afternoon runs up to the night start. Night covers both the time from the night start
        ' onward and the time before the morning start, so it wraps past midnight.
        If JamBayar >= Values.GetValue("shiftpagi", "FM_") And JamBayar < Values.GetValue("shiftsore", "FM_") Then
            CommonFunction.SelectListItem(ddlShift, Values.GetValue("shiftpagi", "RS_"))
        Else
            If JamBayar >= Values.GetValue("shiftsore", "FM_") And JamBayar < Values.GetValue("shiftmalam", "FM_") Then
                CommonFunction.SelectListItem(ddlShift, Values.GetValue("shiftsore", "RS_"))
            Else
                If JamBayar >= Values.GetValue("shiftmalam", "FM_") Or JamBayar < Values.GetValue("shiftpagi", "FM_") Then
                    CommonFunction.SelectListItem(ddlShift, Values.GetValue("shiftmalam", "RS_"))
                End If
            End If
        End If
    End Sub

    



    ''' <summary>
    ''' For each card slot with a positive numeric amount, the fee is the amount times the CCFee of
    ''' the matching bank and card-type row, divided by 100. For example, 1,000,000 at 2.5 gives
    ''' 25,000.00. If no row matches, that slot's fee field is left unchanged.
    ''' </summary>
    Private Sub HitungFeeKartu()
        Dim Values As New DRAVANIX.Common.SetVar
        Dim ClsBank As New MTX.Bank
        With ClsBank
            ' AndAlso keeps CDec from running on non-numeric text, and a zero amount skips the
            ' lookup.
            If IsNumeric(txtTotalBayarKartu1.Text) = True AndAlso _
               CDec(txtTotalBayarKartu1.Text) > 0 Then
                .KdBank = New SqlString(listBank1.SelectedItem.Value.Trim)
                .TipeKartu = New SqlString(listJenisKartu1.SelectedItem.Value.Trim)
                If .SelectByKdBankTpKartu.Rows.Count > 0 Then
                    ' CCFee is read from the same object after the lookup, so it reflects the row
                    ' just found for this slot.
                    txtFeeKartu1.Text = Format((CDec(txtTotalBayarKartu1.Text) * .CCFee.Value) / 100, "#,##0.00")
                End If
            End If

            If IsNumeric(txtTotalBayarKartu2.Text) AndAlso _
          CDec(txtTotalBayarKartu2.Text) > 0 Then
                ' One bank object serves all four slots, and both keys are set again before each
                ' lookup so no earlier slot's values carry over.
                .KdBank = New SqlString(listBank2.SelectedItem.Value.Trim)
                .TipeKartu = New SqlString(listJenisKartu2.SelectedItem.Value.Trim)
                If .SelectByKdBankTpKartu.Rows.Count > 0 Then
                    txtFeeKartu2.Text = Format((CDec(txtTotalBayarKartu2.Text) * .CCFee.Value) / 100, "#,##0.00")
                End If
            End If

            If IsNumeric(txtTotalBayarKartu3.Text) AndAlso _
          CDec(txtTotalBayarKartu3.Text) > 0 Then
                .KdBank = New SqlString(listBank3.SelectedItem.Value.Trim)
                .TipeKartu = New SqlString(listJenisKartu3.SelectedItem.Value.Trim)
                If .SelectByKdBankTpKartu.Rows.Count > 0 Then
                    txtFeeKartu3.Text = Format((CDec(txtTotalBayarKartu3.Text) * .CCFee.Value) / 100, "#,##0.00")
                End If
            End If

            If IsNumeric(txtTotalBayarKartu4.Text) AndAlso _
          CDec(txtTotalBayarKartu4.Text) > 0 Then
                .KdBank = New SqlString(listBank4.SelectedItem.Value.Trim)
                ' The fourth slot has no card-type list. Its type comes from the kddebitbca
                ' setting under the "RS_" prefix.
                .TipeKartu = New SqlString(Values.GetValue("kddebitbca", "RS_").Trim)
                If .SelectByKdBankTpKartu.Rows.Count > 0 Then
                    txtFeeKartu4.Text = Format((CDec(txtTotalBayarKartu4.Text) * .CCFee.Value) / 100, _
                                                                                                    "#,##0.00")
                End If
            End If

        End With
        ClsBank.Dispose()
        ClsBank = Nothing
        Values = Nothing
    End Sub

    ''' <summary>
    ''' Passes when the amount is zero or less; otherwise both the card type and the bank must be
    ''' chosen, and neither may be blank or "none". A blank or non-numeric amount counts as 0.
    ''' </summary>
    Private Function validasicc(ByVal txtBayar As System.Web.UI.WebControls.TextBox, ByVal ddlKartu As System.Web.UI.WebControls.DropDownList, ByVal ddlEDC As System.Web.UI.WebControls.DropDownList) As Boolean
        validasicc = True
        If CDec(IIf(IsNumeric(txtBayar.Text), txtBayar.Text, 0)) > 0 Then
            If ddlKartu.SelectedItem.Value = String.Empty.Trim _
                    Or ddlKartu.SelectedItem.Value.Trim = "none" _
                    Or ddlEDC.SelectedItem.Value.Trim = String.Empty _
                    Or ddlEDC.SelectedItem.Value.Trim = "none" _
                    Then
                validasicc = False
            Else
                validasicc = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Bank-only counterpart of validasicc, used for the fourth slot. A zero, blank or non-numeric
    ''' amount passes, and a positive amount needs a bank that is neither blank nor "none".
    ''' </summary>
    Private Function validasidc(ByVal TxtBayar As System.Web.UI.WebControls.TextBox, ByVal ddlbank As System.Web.UI.WebControls.DropDownList) As Boolean
        validasidc = True
        If CDec(IIf(IsNumeric(TxtBayar.Text), TxtBayar.Text, 0)) > 0 Then
            If ddlbank.SelectedItem.Value.Trim = String.Empty _
                    Or ddlbank.SelectedItem.Value.Trim = "none" Then
                validasidc = False
            Else
                validasidc = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Calls Update_IsCetak for the payment whose number is in txtNobayar.
    ''' </summary>
    Private Sub UpdateIscetak()
        Dim [myClass] As New byrBebas
        With [myClass]
            .NoBayar = New SqlString(txtNobayar.Text.Trim)
            .Update_IsCetak()
            .Dispose()
        End With
        [myClass] = Nothing
    End Sub

    ''' <summary>
    ''' Hides the Print, Delete and Approve buttons on the toolbar.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
        End With
    End Sub

#End Region

#Region "Toolbar"
    ''' <summary>
    ''' Save checks the slots in order: slots 1 to 3 need a card type and a bank (passed as the EDC
    ''' list), and slot 4 needs a bank. The first failure shows a message, moves focus to that
    ''' slot's list and returns before _Save runs.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidVoid
                _Batal()
            Case CSSToolbarItem.tidNew
                ' New resets the whole form with IsOpen left False, so the payment number is
                ' cleared as well.
                prepareScreen()
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave

                If Not validasicc(txtTotalBayarKartu1, listJenisKartu1, listBank1) Then
                    CommonFunction.MsgBox(Me, "Kartu dan Mesin EDC harus diisi.")
                    CommonFunction.Focus(Me, listJenisKartu1.ClientID)

                    Exit Sub
                End If

                If Not validasicc(txtTotalBayarKartu2, listJenisKartu2, listBank2) Then
                    CommonFunction.MsgBox(Me, "Kartu dan Mesin EDC harus diisi.")
                    CommonFunction.Focus(Me, listJenisKartu2.ClientID)

                    Exit Sub
                End If
                If Not validasicc(txtTotalBayarKartu3, listJenisKartu3, listBank3) Then
                    CommonFunction.MsgBox(Me, "Kartu dan Mesin EDC harus diisi.")
                    CommonFunction.Focus(Me, listJenisKartu3.ClientID)

                    Exit Sub
                End If
                If Not validasidc(txtTotalBayarKartu4, listBank4) Then
                    CommonFunction.MsgBox(Me, "Bank harus diisi.")
                    CommonFunction.Focus(Me, listBank4.ClientID)

                    Exit Sub
                End If

                _Save()
        End Select
    End Sub

#End Region

#Region "Control events"

    Private Sub chkPiutang_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPiutang.CheckedChanged
    End Sub

    ''' <summary>
    ''' Looks up the institution by the typed code and shows its name. An unknown code leaves the
    ''' label with its previous text rather than clearing it.
    ''' </summary>
    Private Sub txtKdPerusahaan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKdPerusahaan.TextChanged
        Dim [myClass] As New Instansi
        With [myClass]
            .Kdinstansi = New SqlString(txtKdPerusahaan.Text.Trim)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNmPerusahaan.Text = .Nminstansi.Value
            End If
            .Dispose()
        End With
        [myClass] = Nothing
    End Sub

#End Region
End Class
End Namespace
