' Reads the report page's query string to decide which filter panels to show, prepares each shown
' panel, and stores the report's identifying values in session. Each parameter is handled in its
' own Try block. A value that fails to convert, or a setup call that throws, therefore affects
' only that panel and not the ones after it. A shown panel gets today's date or the current month
' and year, default range text, a filled drop-down list, or an onclick script that opens a
' client-side lookup dialog. The rc, rpt, par and returnUrl values are copied into session
' properties.
#Region "Imports"
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.Medinfras.Web.Common.Helper
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Web.Component
Imports DRAVANIX.Medinfras.Data.Service
Imports DRAVANIX.Medinfras.Data.SqlEntity
Imports DRAVANIX.Medinfras.Data.Base


#End Region

Namespace Web
    Partial Public Class Reports
        Inherits PageBase

        ''' <summary>
        ''' Every panel block follows the same order. It sets Visible from the parameter and then
        ''' reads Visible back to decide whether to prepare the panel. A panel that stays hidden is
        ''' therefore never filled or wired. Blocks do not depend on one another, except that the rc
        ''' block at the end has no Catch.
        ''' </summary>
        Private Sub ReadQueryString()
            Try
                ' CType from String to Boolean accepts "True" or "False" in any letter case, and
                ' numeric text where non-zero means True. Text that does not convert throws. The
                ' empty Catch then skips both the Visible assignment and the setup, so the panel
                ' keeps the visibility it already had.
                pd1.Visible = CType(Request.QueryString("pd1"), Boolean)
                If pd1.Visible = True Then
                    ' Both ends of the period start at the current moment, so the default range
                    ' runs from today to today.
                    Me.calStart.selectedDate = DateTime.Now
                    Me.calEnd.selectedDate = DateTime.Now
                End If
            Catch

            End Try

            Try
                ' This is the same pattern as pd1, on a second calendar pair, so a report can ask
                ' for two separate periods.
                pd11.Visible = CType(Request.QueryString("pd11"), Boolean)
                If pd11.Visible = True Then
                    Me.calStart2.selectedDate = DateTime.Now
                    Me.calEnd2.selectedDate = DateTime.Now
                End If
            Catch

            End Try

            Try
                pd2.Visible = CType(Request.QueryString("pd2"), Boolean)
                If pd2.Visible = True Then
                    Me.calDate.selectedDate = DateTime.Now
                End If
            Catch

            End Try

            Try
                pd3.Visible = CType(Request.QueryString("pd3"), Boolean)
                If pd3.Visible Then
                    ' Both the start and end warehouse lists are filled by the same helper with
                    ' the same flag, so the two lists offer identical choices.
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangAwal, True)
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangAkhir, True)
                End If
            Catch

            End Try

            Try
                pd4.Visible = CType(Request.QueryString("pd4"), Boolean)
                If pd4.Visible Then
                    ' The textbox's rendered ClientID is built into the script, so the client-side
                    ' dialog knows which input to write the chosen item into. The ID must be read
                    ' on the server because the rendered ID can differ from the server control
                    ' name.
                    lbtnItemMulai.Attributes.Add("OnClick", "ShowDialogItem('" & txtItemMulai.ClientID & "');")
                    lbtnItemSampai.Attributes.Add("OnClick", "ShowDialogItem('" & txtItemSampai.ClientID & "');")

                    ' Both ends of the item range are pre-filled with "000" and "ZZZ", so neither
                    ' bound starts empty. A user who never opens the dialog submits these texts as
                    ' the range.
                    Me.txtItemMulai.Text = "000"
                    Me.txtItemSampai.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                pd4a.Visible = CType(Request.QueryString("pd4a"), Boolean)
                If pd4a.Visible = True Then
                    ' Unlike pd4, this panel gets no default text, so the code box starts with
                    ' whatever the markup holds.
                    lnkKdItem.Attributes.Add("OnClick", "ShowDialogItem('" & txtKdItem.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pd4aCR.Visible = CType(Request.QueryString("pd4aCR"), Boolean)
                If pd4aCR.Visible = True Then
                    lnkKdItemCR.Attributes.Add("OnClick", "ShowDialogItem('" & txtKdItemCR.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pd5.Visible = CType(Request.QueryString("pd5"), Boolean)
                If pd5.Visible Then
                    ' "KETADJ" is the key handed to the standard-data helper to choose which list
                    ' is loaded.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlJenisAdjust, "KETADJ", False)
                    ' The list is enabled and the "all" checkbox unchecked, so the panel opens on
                    ' a specific selection rather than on all adjustment types.
                    Me.ddlJenisAdjust.Enabled = True

                    Me.chkAllAdjust.Checked = False
                End If
            Catch

            End Try

            Try
                pd6.Visible = CType(Request.QueryString("pd6"), Boolean)
                If pd6.Visible Then
                    ' This mirrors the pd5 setup, with its own list key, list and "all" checkbox.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlJenisDistribusi, "KETDIS", False)
                    Me.ddlJenisDistribusi.Enabled = True

                    Me.chkAllDist.Checked = False
                End If
            Catch

            End Try

            Try
                ' Some panels, such as this one, only toggle visibility. Their controls get no
                ' server-side defaults here, so their starting state comes from the markup.
                pd92.Visible = CType(Request.QueryString("pd92"), Boolean)
            Catch

            End Try

            Try
                pd7.Visible = CType(Request.QueryString("pd7"), Boolean)
                If pd7.Visible Then
                    ' The supplier range follows the same wiring as the item range. Each lookup
                    ' button targets its own textbox, and both boxes get the "000"/"ZZZ" defaults.
                    lbtnSuppStart.Attributes.Add("OnClick", "ShowDialogSupplierAll('" & txtSuppStart.ClientID & "');")
                    lbtnSuppEnd.Attributes.Add("OnClick", "ShowDialogSupplierAll('" & txtSuppEnd.ClientID & "');")

                    Me.txtSuppStart.Text = "000"
                    Me.txtSuppEnd.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                pd8.Visible = CType(Request.QueryString("pd8"), Boolean)
                If pd8.Visible Then
                    ' The user box starts with the logged-on user's ID, so a report run without
                    ' edits is limited to that user.
                    Me.txtUser.Text = LoggedOnUserID
                End If
            Catch

            End Try

            Try
                pd9.Visible = CType(Request.QueryString("pd9"), Boolean)
                If pd9.Visible Then
                    ' The start and end group lists both load the "GROUP" key and are both
                    ' enabled, so either bound can be changed.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlGrpStart, "GROUP", False)
                    Me.ddlGrpStart.Enabled = True
                    CommonFunction.SetDropDownLisToStdData(Me.ddlGrpEnd, "GROUP", False)
                    Me.ddlGrpEnd.Enabled = True

                    Me.chkAllGrp.Checked = False
                End If
            Catch

            End Try

            Try
                pd10.Visible = CType(Request.QueryString("pd10"), Boolean)
                If pd10.Visible Then
                    ' The source and destination warehouse boxes share one dialog function. Only
                    ' the target textbox ID passed to it differs.
                    lbtnGudangAsal.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudangAsal.ClientID & "');")
                    lbtnGudangTujuan.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudangTujuan.ClientID & "');")

                    Me.txtGudangAsal.Text = "000"
                    Me.txtGudangTujuan.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                pd17.Visible = CType(Request.QueryString("pd17"), Boolean)
                If pd17.Visible Then
                    ' This uses the same dialog as pd10 on a separate pair of textboxes, so both
                    ' warehouse ranges can appear on one page without sharing inputs.
                    lbtnGudangStart.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudangStart.ClientID & "');")
                    lbtnGudangEnd.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudangEnd.ClientID & "');")

                    Me.txtGudangStart.Text = "000"
                    Me.txtGudangEnd.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                pd12.Visible = CType(Request.QueryString("pd12"), Boolean)
            Catch

            End Try

            Try
                pd13.Visible = CType(Request.QueryString("pd13"), Boolean)
            Catch

            End Try

            Try
                pd97.Visible = CType(Request.QueryString("pd97"), Boolean)
            Catch

            End Try

            Try
                pd14.Visible = CType(Request.QueryString("pd14"), Boolean)
                If pd14.Visible Then
                    ' This panel shows a single warehouse list, filled by the same helper used for
                    ' the pd3 range.
                    CommonFunction.SetDropDownLisToGudang(ddlKdGudang, True)
                End If
            Catch

            End Try

            Try
                ' Unlike the other blocks, this one compares the raw text with "True" instead of
                ' converting it. A missing parameter compares as False, so the panel is hidden
                ' without an exception. The comparison is case-sensitive, so "true" also hides it,
                ' although CType would accept that value.
                pd18.Visible = (Request.QueryString("pd18") = "True")
                If pd18.Visible Then
                    Me.txtInstansiAwal.Text = "000"
                    Me.txtInstansiAkhir.Text = "ZZZ"

                    ' The script reads nothing from the textbox on the server, so attaching it
                    ' after the default text is set gives the same result as attaching it before.
                    lbtnInstansiAwal.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & Me.txtInstansiAwal.ClientID & "');")
                    lbtnInstansiAkhir.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & Me.txtInstansiAkhir.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pd14CR.Visible = CType(Request.QueryString("pd14CR"), Boolean)
                If pd14CR.Visible Then
                    ' This has its own list control, separate from pd14's, so both warehouse
                    ' panels can be shown and submitted independently.
                    CommonFunction.SetDropDownLisToGudang(ddlKdGudangCR, True)
                End If
            Catch

            End Try

            Try
                ' returnUrl is stored only when present. Without it, any value already in
                ' Session_ReturnUrl from an earlier request stays in place.
                If Not Request.QueryString("returnUrl") Is Nothing Then Session_ReturnUrl = Request.QueryString("returnUrl")
            Catch

            End Try

            Try
                pd22.Visible = CType(Request.QueryString("pd22"), Boolean)
                If pd22.Visible Then
                    ' Month(...).ToString yields an unpadded number, for example month 3 gives "3"
                    ' and not "03". The list items must use that form for the selection to match.
                    CommonFunction.SelectListItem(Me.ddlBulanAwal, Month(Date.Now()).ToString)
                    CommonFunction.SelectListItem(Me.ddlBulanAkhir, Month(Date.Now()).ToString)

                    CommonFunction.SelectListItem(Me.ddlTahunAwal, Year(Date.Now()).ToString)
                    CommonFunction.SelectListItem(Me.ddlTahunAkhir, Year(Date.Now()).ToString)
                End If
            Catch

            End Try

            Try
                pd94.Visible = CType(Request.QueryString("pd94"), Boolean)
                If pd94.Visible Then
                    ' This is the single month-and-year pair for one reporting month, set to the
                    ' current month and year.
                    CommonFunction.SelectListItem(Me.ddlBln, Month(Date.Now()).ToString)
                    CommonFunction.SelectListItem(Me.ddlblnTahun, Year(Date.Now()).ToString)

                End If
            Catch

            End Try

            Try
                pd20.Visible = CType(Request.QueryString("pd20"), Boolean)
                If pd20.Visible Then
                    ' Only the year is preset here, for reports filtered by a whole year.
                    CommonFunction.SelectListItem(Me.ddlthn, Year(Date.Now()).ToString)
                End If
            Catch

            End Try

            Try
                pd21.Visible = CType(Request.QueryString("pd21"), Boolean)
                If pd21.Visible Then
                    ' Only the start and end months are preset. This panel has no year list to
                    ' fill.
                    CommonFunction.SelectListItem(Me.ddlBlnAwal, Month(Date.Now()).ToString)
                    CommonFunction.SelectListItem(Me.ddlBlnAkhir, Month(Date.Now()).ToString)

                End If
            Catch

            End Try

            Try
                pd23.Visible = CType(Request.QueryString("pd23"), Boolean)
                If pd23.Visible Then
                    ' Prescription-type choices are loaded by a dedicated helper instead of the
                    ' standard-data helper.
                    CommonFunction.SetDropDownLisToJenisResep(Me.ddlJenisResep)
                End If
            Catch

            End Try


            Try
                pd89.Visible = CType(Request.QueryString("pd89"), Boolean)
                If pd89.Visible Then
                    ' The transaction-type list is loaded by its own helper, with no key argument.
                    CommonFunction.SetDropDownLisToTipeTransaksi(Me.ddlTipeTransaksi)
                End If
            Catch

            End Try

            Try
                pd60.Visible = CType(Request.QueryString("pd60"), Boolean)
                If pd60.Visible Then
                    ' This passes the same "GROUP" key used for pd9, but through the group-item
                    ' helper and with the flag set to True.
                    CommonFunction.SetDropDownLisToGroupItem(Me.ddlGroupItem, "GROUP", True)
                End If
            Catch

            End Try

            Try
                pd60CR.Visible = CType(Request.QueryString("pd60CR"), Boolean)
                If pd60CR.Visible Then
                    CommonFunction.SetDropDownLisToGroupItem(Me.ddlGroupItemCR, "GROUP", True)
                End If
            Catch

            End Try

            Try
                pd61.Visible = CType(Request.QueryString("pd61"), Boolean)
                If pd61.Visible Then
                    ' The purchase-order type list is keyed by "PESANID".
                    CommonFunction.SetDropDownLisToJenisPurchaseOrder(Me.ddlJenisPurchaseOrder, "PESANID", False)
                End If
            Catch

            End Try

            Try
                pd96.Visible = CType(Request.QueryString("pd96"), Boolean)
                If pd96.Visible Then
                    ' The PO status list is keyed by "STATUSPO". The pd96CR block below loads the
                    ' same key into a separate control.
                    CommonFunction.SetDropDownLisToStatusPO(Me.ddlStatusPO, "STATUSPO", False)
                End If
            Catch

            End Try

            Try
                pd96CR.Visible = CType(Request.QueryString("pd96CR"), Boolean)
                If pd96CR.Visible Then
                    CommonFunction.SetDropDownLisToStatusPO(Me.ddlStatusPOCR, "STATUSPO", False)
                End If
            Catch

            End Try

            Try
                pd24.Visible = CType(Request.QueryString("pd24"), Boolean)
                If pd24.Visible Then
                    ' The approval variant of the prescription-type list is filled by its own
                    ' helper.
                    CommonFunction.SetDropDownLisToJenisResepApp(ddlJenisResepApp)
                End If
            Catch

            End Try

            Try
                pd25.Visible = CType(Request.QueryString("pd25"), Boolean)
                If pd25.Visible Then
                    ' This is a second prescription-type list, separate from pd23's, so the two
                    ' panels do not share one control.
                    CommonFunction.SetDropDownLisToJenisResep(Me.ddlJenisResep2)
                End If
            Catch


            End Try

            Try
                pd26.Visible = CType(Request.QueryString("pd26"), Boolean)
            Catch

            End Try

            Try
                pd27.Visible = CType(Request.QueryString("pd27"), Boolean)
                If pd27.Visible Then
                    ' The shift list is loaded from standard data with the "SHIFT" key.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlShift, "SHIFT", False)
                End If
            Catch

            End Try

            Try
                pd28.Visible = CType(Request.QueryString("pd28"), Boolean)
            Catch

            End Try

            Try
                pd29.Visible = CType(Request.QueryString("pd29"), Boolean)
                If pd29.Visible Then
                    ' The branch range reuses the customer lookup dialog, and each button targets
                    ' its own textbox.
                    lbtnCabangAsal.Attributes.Add("OnClick", "ShowDialogCustomerAll('" & txtCabangAsal.ClientID & "');")
                    lbtnCabangTujuan.Attributes.Add("OnClick", "ShowDialogCustomerAll('" & txtCabangTujuan.ClientID & "');")

                    Me.txtCabangAsal.Text = "000"
                    Me.txtCabangTujuan.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                Me.pd88.Visible = CType(Request.QueryString("pd88"), Boolean)
                If pd88.Visible Then
                    ' The day-count box starts at "1".
                    Me.txtnhari.Text = "1"
                End If
            Catch

            End Try

            Try
                pd98.Visible = CType(Request.QueryString("pd98"), Boolean)
                If pd98.Visible Then
                    ' JavaScript names are case-sensitive, so the lower-case showDialogGroupItem
                    ' must match the client function's name exactly.
                    lbtngroupitemawal.Attributes.Add("OnClick", "showDialogGroupItem('" & Me.txtgroupitemawal.ClientID & "');")
                    lbtngroupitemakhir.Attributes.Add("OnClick", "showDialogGroupItem('" & Me.txtgroupitemakhir.ClientID & "');")

                    Me.txtgroupitemawal.Text = "000"
                    Me.txtgroupitemakhir.Text = "ZZZ"
                End If
            Catch

            End Try

            Try
                pd99.Visible = CType(Request.QueryString("pd99"), Boolean)
                If pd99.Visible Then
                    ' The unit range uses its own dialog function and gets the same "000"/"ZZZ"
                    ' defaults as the other code ranges.
                    lbtndataunitbagianawal.Attributes.Add("OnClick", "showDialogUnitBagian('" & Me.txtDataUnitBagianAwal.ClientID & "');")
                    lbtndataunitbagianakhir.Attributes.Add("OnClick", "showDialogUnitBagian('" & Me.txtDataUnitBagianAkhir.ClientID & "');")

                    Me.txtDataUnitBagianAwal.Text = "000"
                    Me.txtDataUnitBagianAkhir.Text = "ZZZ"
                End If


            Catch

            End Try

            Try
                pd30.Visible = CType(Request.QueryString("pd30"), Boolean)
                If pd30.Visible Then
                    ' This sets one month and one year, both to the current month and year.
                    CommonFunction.SelectListItem(Me.ddlBulan, Month(Date.Now()).ToString)
                    CommonFunction.SelectListItem(Me.ddlTahun, Year(Date.Now()).ToString)
                End If
            Catch

            End Try

            Try
                pd31.Visible = CType(Request.QueryString("pd31"), Boolean)
                If pd31.Visible Then
                    lbtnCabang.Attributes.Add("OnClick", "ShowDialogCustomerAll('" & txtCabang.ClientID & "');")
                    ' Unlike the range pairs, the single branch box is cleared instead of
                    ' pre-filled, so it starts empty.
                    txtCabang.Text = String.Empty
                End If
            Catch

            End Try

            Try
                pd32.Visible = CType(Request.QueryString("pd32"), Boolean)
            Catch

            End Try

            Try
                pd33.Visible = CType(Request.QueryString("pd33"), Boolean)
                If pd33.Visible Then
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangId, False)
                    ' The location lists depend on the warehouse list's selected value, so the
                    ' warehouse list must be filled first. If it has no selected item,
                    ' SelectedItem is Nothing and reading Value throws. The Catch then leaves both
                    ' location lists unfilled while the panel stays visible.
                    CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAwal, ddlGudangId.SelectedItem.Value, False)
                    CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAkhir, ddlGudangId.SelectedItem.Value, False)
                End If
            Catch

            End Try

            Try
                pd33a.Visible = CType(Request.QueryString("pd33a"), Boolean)
            Catch

            End Try
            '--untuk kartu stock item.
            Try
                pd95.Visible = CType(Request.QueryString("pd95"), Boolean)
                If pd95.Visible Then
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangIdSatu, False)
                    ' The first warehouse is selected before its value is read, so the location
                    ' list starts with that warehouse's locations.
                    Me.ddlGudangIdSatu.SelectedIndex = 0
                    CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAwalSatu, ddlGudangIdSatu.SelectedItem.Value, False)
                End If


            Catch

            End Try


            Try
                pd34.Visible = CType(Request.QueryString("pd34"), Boolean)
            Catch

            End Try

            Try
                pd34CR.Visible = CType(Request.QueryString("pd34CR"), Boolean)
            Catch

            End Try


            Try
                pd35.Visible = CType(Request.QueryString("pd35"), Boolean)
            Catch

            End Try

            Try
                pd35CR.Visible = CType(Request.QueryString("pd35CR"), Boolean)
            Catch

            End Try

            Try
                pd36.Visible = CType(Request.QueryString("pd36"), Boolean)
            Catch

            End Try

            Try
                pd37.Visible = CType(Request.QueryString("pd37"), Boolean)
            Catch

            End Try


            Try
                pd50.Visible = CType(Request.QueryString("pd50"), Boolean)
                If pd50.Visible Then
                    ' This item-category list is keyed by "FM_JNSITEM" with the flag False, while
                    ' pd51 uses a different key with the flag True.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlktrItem, "FM_JNSITEM", False)
                End If
            Catch

            End Try

            Try
                pd51.Visible = CType(Request.QueryString("pd51"), Boolean)
                If pd51.Visible Then
                    CommonFunction.SetDropDownLisToStdData(Me.ddljnsItem, "JNITEMFM", True)
                End If
            Catch

            End Try

            Try
                pdGudang.Visible = CType(Request.QueryString("pdGudang"), Boolean)
                If pdGudang.Visible Then
                    ' The start and end warehouse lists for this range are filled the same way as
                    ' pd3's, on separate controls.
                    CommonFunction.SetDropDownLisToGudang(Me.ddlKdGudangAwal, True)
                    CommonFunction.SetDropDownLisToGudang(Me.ddlKdGudangAkhir, True)
                End If
            Catch

            End Try

            Try
                pdGudangSingle.Visible = CType(Request.QueryString("pdGudangSingle"), Boolean)
                If pdGudangSingle.Visible Then
                    ' This is a single warehouse list. The CR variant below fills its own control
                    ' the same way.
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangSingle, True)
                End If
            Catch

            End Try

            Try
                pdGudangSingleCR.Visible = CType(Request.QueryString("pdGudangSingleCR"), Boolean)
                If pdGudangSingleCR.Visible Then
                    CommonFunction.SetDropDownLisToGudang(Me.ddlGudangSingleCR, True)
                End If
            Catch

            End Try

            Try
                pdSupplier.Visible = CType(Request.QueryString("pdSupplier"), Boolean)
                If pdSupplier.Visible Then
                    ' This is a single supplier box and reuses the supplier dialog used by the pd7
                    ' range.
                    lnkSupplier.Attributes.Add("OnClick", "ShowDialogSupplierAll('" & Me.txtSupplier.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pdSupplierCR.Visible = CType(Request.QueryString("pdSupplierCR"), Boolean)
                If pdSupplierCR.Visible Then
                    lnkSupplierCR.Attributes.Add("OnClick", "ShowDialogSupplierAll('" & Me.txtSupplierCR.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pdDokter.Visible = CType(Request.QueryString("pdDokter"), Boolean)
                If pdDokter.Visible Then
                    ' The doctor dialog opens both on click and on F2 (HookKeyCode).
                    lnkDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & Me.txtDokter.ClientID & "');")
                    ' The textbox's current value is read in the browser when the key is pressed,
                    ' not when the page is rendered. The hook therefore receives whatever the user
                    ' has typed so far.
                    lnkDokter.Attributes.Add("onKeyDown", "HookKeyCode(urlbdokter, document.getElementById('" & Me.txtDokter.ClientID & "').value, '" & Me.txtDokter.ClientID & "');")
                End If
            Catch

            End Try

            Try
                pdkontrak.Visible = CType(Request.QueryString("pdkontrak"), Boolean)
                If pdkontrak.Visible Then
                    ' Clicking the producer button runs two calls in turn: the producer dialog,
                    ' then the contract dialog for the producer box's current value. In
                    ' JavaScript, replace with a string pattern changes only the first "#" to
                    ' "!~", so a code like "A#B#C" becomes "A!~B#C".
                    lbtnKodeProdusen.Attributes.Add("OnClick", "ShowDialogProdusen('" & txtKodeProdusen.ClientID & "');" & "ShowDialogKontrakProdusen('" & txtNoKontrak.ClientID & "',document.getElementById('" & txtKodeProdusen.ClientID & "').value.replace('#','!~'));")
                    ' The contract button alone runs only the contract dialog, filtered by
                    ' whatever producer code is already in the box.
                    lbtnNoKontrak.Attributes.Add("OnClick", "ShowDialogKontrakProdusen('" & txtNoKontrak.ClientID & "',document.getElementById('" & txtKodeProdusen.ClientID & "').value.replace('#','!~'));")
                End If
            Catch

            End Try

            Try
                pdPdLine.Visible = CType(Request.QueryString("pdPdLine"), Boolean)
                If pdPdLine.Visible Then
                    ' The product-line list is filled by the item-group helper. The CR block below
                    ' fills a separate list the same way.
                    CommonFunction.SetDropDownLisToKelompokItem(Me.ddlPdLine, True)
                End If
            Catch

            End Try

            Try
                pdPdLineCR.Visible = CType(Request.QueryString("pdPdLineCR"), Boolean)
                If pdPdLineCR.Visible Then
                    CommonFunction.SetDropDownLisToKelompokItem(Me.ddlPdLineCR, True)
                End If
            Catch

            End Try

            Try
                pdBagian.Visible = CType(Request.QueryString("pdBagian"), Boolean)
                If pdBagian.Visible Then
                    ' The unit list key is passed in lower case as "unitrs", unlike the upper-case
                    ' keys used elsewhere.
                    CommonFunction.SetDropDownLisToStdData(Me.ddlBagian, "unitrs", True)
                End If
            Catch

            End Try


            Try
                ' The status panels that follow only toggle visibility, so any choices inside them
                ' come from the markup.
                pdStatusPermintaan.Visible = CType(Request.QueryString("pdStatusPermintaan"), Boolean)
            Catch

            End Try

            Try
                pdStatusApproval.Visible = CType(Request.QueryString("pdStatusApproval"), Boolean)
            Catch

            End Try

            Try
                pdStatusOutstanding.Visible = CType(Request.QueryString("pdStatusOutstanding"), Boolean)
            Catch

            End Try

            Try
                pdSelisih.Visible = CType(Request.QueryString("pdSelisih"), Boolean)
            Catch

            End Try

            Try
                pdTrans.Visible = CType(Request.QueryString("pdTrans"), Boolean)
            Catch
            End Try

            Try
                ' This block has Finally and no Catch, so an exception here is not swallowed the
                ' way the other blocks' exceptions are. The label is still set before that
                ' exception leaves the method.
                If Not Request.QueryString("rc") Is Nothing Then Session_ReportCaption = Request.QueryString("rc")
            Finally
                ' The label takes its text straight from the query string, not from
                ' Session_ReportCaption. HtmlEncode keeps any markup characters in the caption
                ' from being rendered as HTML.
                lblReportDesc.Text = Server.HtmlEncode(Request.QueryString("rc"))
            End Try

            Try
                ' rpt is copied to session only when present, so a request without it keeps the
                ' earlier Session_rpt value.
                If Not Request.QueryString("rpt") Is Nothing Then Session_rpt = Request.QueryString("rpt")
            Catch

            End Try

            Try
                ' par follows the same rule as rpt: it is copied only when present, and an absent
                ' value leaves Session_par unchanged.
                If Not Request.QueryString("par") Is Nothing Then Session_par = Request.QueryString("par")
            Catch

            End Try
        End Sub

    End Class
End Namespace
