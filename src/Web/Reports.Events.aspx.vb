' Lets a user pick a report from a tree, set its filters and open it in a new browser window. On
' the first load, Page_Load reads the query string, sets the default gudang codes, trims the
' toolbar and builds the tree with GenerateReportExplorer, whose links point back to this page
' with the panels to show and the report to run. Text-box lookups such as _OpenGudang fill each
' box's label from the business objects while the user edits. Print goes to _PrintPreviewCR when
' the session holds a report file, and otherwise to btnPreview1_Click. Both paths read only the
' filter panels that are visible, so panel visibility decides every parameter that is sent.
Imports System
Imports System.Data.SqlTypes
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text

Namespace Web
    Partial Public Class Reports
        Inherits PageBase

#Region " Code Web Form Designer Generated "

        ''' <summary>
        ''' Builds a GET URL for the report host from the visible panels and has the browser open
        ''' it. Each panel block appends one or more "key=value" pairs and then a trailing "&amp;".
        ''' The last character is removed at the end, so blocks can be added or reordered without
        ''' separator bookkeeping.
        ''' </summary>
        Private Sub btnPreview1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview1.Click

            Dim str As StringBuilder = New StringBuilder()

            With str

                .Append("http://" & Context.Request.Url.Host & HisConfiguration.ReportsFolder.Trim & Me.Session_ReturnUrl)

                ' The "?" is written even when no panel adds anything. In that case it is the
                ' character that the final Remove drops, leaving a URL with no query string.
                .Append("?")

                If pd1.Visible Then
                End If

                ' Dates use month/day/year with two-digit month and day and a four-digit year.
                ' pd11 reads calStart2 and calEnd2, not the calendars that _PrintPreviewCR reads
                ' for pd1.
                If pd11.Visible Then

                    .Append("tl2=" & Format(Me.calStart2.selectedDate, "MM/dd/yyyy"))
                    .Append("&tr2=" & Format(Me.calEnd2.selectedDate, "MM/dd/yyyy"))
                    .Append("&")

                End If

                If pd4.Visible Then

                    ''Item Start and End
                    .Append("il=" & HttpUtility.UrlEncode(txtItemMulai.Text.Trim))
                    .Append("&ir=" & HttpUtility.UrlEncode(txtItemSampai.Text.Trim))
                    .Append("&")

                End If

                ' With chkAllDist checked, no jt key is sent at all, so the report host sees its
                ' absence rather than a wildcard.
                If pd6.Visible Then

                    ''Jenis Distribusi
                    ' - Checked
                    If Not chkAllDist.Checked Then
                        ' This and the other dropdown values are appended unencoded, and
                        ' SelectedItem.Value is read directly, so each dropdown read here must
                        ' hold at least one item.
                        .Append("jt=" + Me.ddlJenisDistribusi.SelectedItem.Value.Trim)
                        .Append("&")
                    End If

                End If

                If pd8.Visible Then
                    .Append("usr=" & HttpUtility.UrlEncode(Me.txtUser.Text.Trim))
                    .Append("&")
                End If

                ' Both group bounds are sent together, or neither is, depending on chkAllGrp.
                If pd9.Visible Then

                    ' - Group Start and End
                    ' - Checked
                    If Not chkAllGrp.Checked Then
                        .Append("gl=" + Me.ddlGrpStart.SelectedItem.Value.Trim)
                        .Append("&")

                        .Append("gp=" + Me.ddlGrpEnd.SelectedItem.Value.Trim)
                        .Append("&")

                    End If

                End If

                If pd10.Visible Then
                    .Append("gasl=" + HttpUtility.UrlEncode(Me.txtGudangAsal.Text.Trim))
                    .Append("&gtuj=" + HttpUtility.UrlEncode(Me.txtGudangTujuan.Text.Trim))
                    .Append("&")
                End If

                '' 1. Lap pembelian per supplier per item ("SummaryDetail")
                If pd12.Visible Then

                    ' Only the first item is tested. If neither option is selected, the Else
                    ' branch sends rt=det. The same key rt is also written by pd26, pd28 and pd32,
                    ' each with its own values.
                    If Me.rbReportType.Items(0).Selected = True Then
                        .Append("rt=sum")
                        .Append("&")
                    Else
                        .Append("rt=det")
                        .Append("&")
                    End If
                End If

                '' 2. Lap Penjualan per Kasir ("DetailKasir")
                If pd13.Visible Then

                    ' - Tampil Data rbKasirType.Items(0).Selected = True 
                    If Me.rbKasirType.Items(0).Selected = True Then
                        .Append("kasir=per")
                        .Append("&")
                    Else
                        .Append("kasir=all")
                        .Append("&")
                    End If
                End If

                '' 3. Lap Stok Opname
                If pd17.Visible Then

                    ' - Gudang Awal dan Gudang Akhir txtGudangStart, txtGudangEnd
                    .Append("gaw=" + HttpUtility.UrlEncode(Me.txtGudangStart.Text.Trim))
                    .Append("&gak=" + HttpUtility.UrlEncode(Me.txtGudangEnd.Text.Trim))
                    .Append("&")

                End If

                '' 8. Lap Nilai Persediaan 
                If pd22.Visible Then

                    ' - Tampil Data Bulan Awal dan bulan Akhir
                    .Append("blaw=" + Me.ddlBulanAwal.SelectedItem.Value.Trim)
                    .Append("&thaw=" + Me.ddlTahunAwal.SelectedItem.Value.Trim)
                    .Append("&blak=" + Me.ddlBulanAkhir.SelectedItem.Value.Trim)
                    .Append("&thak=" + Me.ddlTahunAkhir.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                '' 9. Lap Kartu Obat
                If pd94.Visible Then

                    ' - Tampil satu bulan dari tahun 
                    .Append("satubln=" + Me.ddlBln.SelectedItem.Value.Trim)
                    .Append("&satuthn=" + Me.ddlblnTahun.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                If pd20.Visible Then

                    ' - Tampil tahun 
                    .Append("yr=" + Me.ddlthn.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                If pd21.Visible Then

                    ' - Tampil Data Bulan Awal dan bulan Akhir
                    .Append("blawl=" + Me.ddlBlnAwal.SelectedItem.Value.Trim)
                    .Append("&blakl=" + Me.ddlBlnAkhir.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                ' Penambahan Laporan Package List

                If pd89.Visible Then

                    .Append("ttr=" + Me.ddlTipeTransaksi.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                '' 19. Lap Transaksi PO per Item 
                If pd61.Visible Then

                    ' - dropdownlist terima atau sudah diterima 
                    .Append("jpo=" + Me.ddlJenisPurchaseOrder.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                '' 20. Lap Nilai Persediaan 
                If pd26.Visible Then

                    ' pd26 reuses the key rt with the values n and q. If pd12 is also visible, the
                    ' query string carries rt twice.
                    If Me.rbStatusABCType.Items(0).Selected = True Then
                        .Append("rt=n")
                        .Append("&")
                    Else
                        .Append("rt=q")
                        .Append("&")
                    End If
                End If

                '' 21. Lap Transaksi Penjualan per Shift  
                '' 21. Lap Transaksi Penjualan Per Confirm By
                If pd27.Visible Then

                    .Append("sh=" + Me.ddlShift.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                '' 22. Lap Pembelian/Retur Obat Per Supplier
                If pd28.Visible Then

                    ' The first item maps to rt=retur, and every other state maps to rt=supplier.
                    If Me.rbReturObatAlkes.Items(0).Selected = True Then
                        .Append("rt=retur")
                        .Append("&")
                    Else
                        .Append("rt=supplier")
                        .Append("&")
                    End If
                End If

                '' 23. Lap Transfer Item Antar Cabang
                If pd29.Visible Then

                    ' - Field CabangAwal dan Cabang Akhir txtCabangAsal, txtCabangTujuan
                    .Append("casl=" + HttpUtility.UrlEncode(Me.txtCabangAsal.Text.Trim))
                    .Append("&ctuj=" + HttpUtility.UrlEncode(Me.txtCabangTujuan.Text.Trim))
                    .Append("&")

                End If

                '' 30. Penambahan Laporan Laporan SO Multiple PIC
                If pd99.Visible Then

                    ' - Unit bagian awal dan akhir
                    .Append("ubl=" + HttpUtility.UrlEncode(Me.txtdataunitbagianawal.Text.Trim))
                    .Append("&ubr=" + HttpUtility.UrlEncode(Me.txtdataunitbagianakhir.Text.Trim))
                    .Append("&")

                End If

                '' 24. Lap Pembelian/Retur Obat Alkes
                If pd30.Visible Then

                    ' pd30 writes the same blaw and thaw keys as pd22, taken from the ddlBulan and
                    ' ddlTahun lists instead.
                    .Append("blaw=" + Me.ddlBulan.SelectedItem.Value.Trim)
                    .Append("&thaw=" + Me.ddlTahun.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                '' 25. Lap Stok Opname Per Instalasi
                If pd31.Visible Then

                    ' - Field Cabang Header txtCabang
                    .Append("cab=" + HttpUtility.UrlEncode(Me.txtCabang.Text.Trim))
                    .Append("&")

                End If

                '' 26. Lap List Penjualan 
                If pd32.Visible Then

                    ' - Tampil Data 
                    If Me.rbReportType2.Items(0).Selected = True Then
                        ' The first item sends rt=item, and anything else sends rt=cabang.
                        .Append("rt=item")
                        .Append("&")
                    Else
                        .Append("rt=cabang")
                        .Append("&")
                    End If
                End If

                '' Pembuatan Laporan Item Resep Per Waktu
                If pd36.Visible Then

                    ' The shift comes from a dropdown value, while the type is the radio list's
                    ' index as text.
                    .Append("shift=" + Me.ddlResepShift.SelectedItem.Value.Trim)
                    .Append("&")
                    ' SelectedIndex is -1 when no option is chosen, which sends type=-1.
                    .Append("type=" + Me.rbResepType.SelectedIndex.ToString)
                    .Append("&")

                End If

                '' Pembuatan Laporan Transaksi Pembelian
                If pd37.Visible Then

                    ' As with pd36, the index is sent, so reordering the rbPembelian items changes
                    ' the values the report host receives.
                    .Append("group=" + Me.rbPembelian.SelectedIndex.ToString)
                    .Append("&")

                End If

                '' Penambahan WH Management Antar Departemen
                If pd50.Visible Then

                    .Append("ji=" + Me.ddlktrItem.SelectedItem.Value.Trim)
                    .Append("&")

                End If

                ' Drops the last character: the trailing "&" of the last visible block, or the "?"
                ' when no block wrote anything.
                .Remove(.Length - 1, 1)
            End With

            ' JavaScriptStringEncode escapes quotes and backslashes so the URL cannot end the
            ' single-quoted JavaScript string early. The typed codes were URL-encoded above.
            Response.Write("<script language=javascript>window.open('" & HttpUtility.JavaScriptStringEncode(str.ToString) & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")


        End Sub

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

#End Region

        ''' <summary>
        ''' Setup runs only on the first request. Postbacks keep the controls' state and rely on the
        ''' event handlers below.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            If Not IsPostBack Then

                ' ReadQueryString runs first because _kdgudang, tested just below, is read after
                ' it.
                Me.ReadQueryString()

                Call CommonFunction.SetDropDownLisToStdData(Me.ddlTrans, "transid", True)

                ' With no gudang code, only the Start/End boxes get the default pair 000 and ZZZ,
                ' which is also the pair chkSuppAll and chkAllItem write. Their labels are not
                ' looked up.
                If Me._kdgudang.Trim.Length = 0 Then
                    Me.txtGudangStart.Text = "000"
                    Me.txtGudangEnd.Text = "ZZZ"
                Else
                    ' A known code is written to all four gudang boxes, and each label is then
                    ' filled by _OpenGudang.
                    Me.txtGudangAwal.Text = Trim(Me._kdgudang)
                    Me.txtGudangAkhir.Text = Trim(Me._kdgudang)
                    Me.txtGudangStart.Text = Trim(Me._kdgudang)
                    Me.txtGudangEnd.Text = Trim(Me._kdgudang)

                    Me._OpenGudang(Me.txtGudangAwal, Me.lblKdGudangAwal)
                    Me._OpenGudang(Me.txtGudangAkhir, Me.lblKdGudangAkhir)
                    Me._OpenGudang(Me.txtGudangStart, Me.lblGudangStart)
                    Me._OpenGudang(Me.txtGudangEnd, Me.lblGudangEnd)

                End If

                ' The toolbar and the tree are built last. GenerateReportExplorer clears and
                ' refills the tree, so calling it on a postback would rebuild it.
                Call Me.setToolbarVisibleButton()
                Call Me.GenerateReportExplorer()


            End If

        End Sub

#Region "Open A_All"

        ''' <summary>
        ''' Refreshes the label, then enables the location lists only when both gudang boxes hold
        ''' the same text. The comparison is on untrimmed text, so "A1 " and "A1" count as
        ''' different.
        ''' </summary>
        Private Sub txtGudangAwal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangAwal.TextChanged

            Me._OpenGudang(txtGudangAwal, lblKdGudangAwal)
            If Me.txtGudangAwal.Text <> Me.txtGudangAkhir.Text Then
                ddlLokasiAwal.Enabled = False
                ddlLokasiAkhir.Enabled = False
            Else
                ddlLokasiAwal.Enabled = True
                ddlLokasiAkhir.Enabled = True
                ' Both lists are loaded from the same code because the two boxes are equal here.
                ' The Awal list is read from txtGudangAwal and the Akhir list from txtGudangAkhir.
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiAwal, Me.txtGudangAwal.Text.Trim, False)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiAkhir, Me.txtGudangAkhir.Text.Trim, False)
            End If
        End Sub

        ''' <summary>
        ''' Shared lookup for every gudang text box. It writes the gudang name to the label, or
        ''' clears the label when no current record matches.
        ''' </summary>
        Private Sub _OpenGudang(ByVal txt As TextBox, ByVal lbl As Label)

            ' Empty or blank text returns before any lookup and leaves the label holding whatever
            ' it showed before.
            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _objkepem As New gudang
            With _objkepem

                .KdGudang = Trim(txt.Text)

                ' The business object is filtered by the key set on it. Only the row count is
                ' used, and the name is then read from the object's own field.
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.NmGudang.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            ' The object is disposed on both branches. An exception from SelectOne would skip
            ' this.
            _objkepem.Dispose()
            _objkepem = Nothing

        End Sub
        ''' <summary>
        ''' Looks up a StdfieldDT row by field group and code. Unlike _OpenGudang, it has no
        ''' empty-text guard, so the lookup runs for any text and clears the label when nothing
        ''' matches.
        ''' </summary>
        Private Sub _OpenGroupItem(ByVal txt As TextBox, ByVal lbl As Label, ByVal kdfield As String)

            Dim _objkepem As New StdfieldDT
            With _objkepem
                .KdField = Trim(kdfield)
                .KdUser = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.NmKdUser.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _objkepem.Dispose()
            _objkepem = Nothing

        End Sub


        ''' <summary>
        ''' Same lookup as _OpenGroupItem, with the kdfield passed by the unit-bagian boxes, which
        ''' is "UNITRS". It has no empty-text guard either.
        ''' </summary>
        Private Sub _OpenUnitBagian(ByVal txt As TextBox, ByVal lbl As Label, ByVal kdfield As String)

            Dim _objkepem As New StdfieldDT
            With _objkepem
                .KdField = Trim(kdfield)
                .KdUser = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.NmKdUser.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _objkepem.Dispose()
            _objkepem = Nothing

        End Sub

        ''' <summary>
        ''' Finds the cabang name through the customer object by kdcustomer. Blank text leaves the
        ''' label unchanged.
        ''' </summary>
        Private Sub _OpenCabang(ByVal txt As TextBox, ByVal lbl As Label)

            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _objkepem As New customer
            With _objkepem

                .kdcustomer = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.nmcustomer.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _objkepem.Dispose()
            _objkepem = Nothing

        End Sub

        ''' <summary>
        ''' Mirror of txtGudangAwal_TextChanged, so whichever box changes, the same equality rule
        ''' enables or disables the location lists.
        ''' </summary>
        Private Sub txtGudangAkhir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangAkhir.TextChanged

            Me._OpenGudang(txtGudangAkhir, lblKdGudangAkhir)
            If Me.txtGudangAkhir.Text <> Me.txtGudangAwal.Text Then
                ddlLokasiAwal.Enabled = False
                ddlLokasiAkhir.Enabled = False
            Else
                ddlLokasiAwal.Enabled = True
                ddlLokasiAkhir.Enabled = True
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiAwal, Me.txtGudangAwal.Text.Trim, False)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiAkhir, Me.txtGudangAkhir.Text.Trim, False)
            End If

        End Sub

#End Region

        ''' <summary>
        ''' ddlJenisAdjust is disabled while its all box is checked. No code shown here reads it
        ''' into a URL.
        ''' </summary>
        Private Sub chkAllAdjust_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllAdjust.CheckedChanged
            With Me.chkAllAdjust

                If .Checked Then
                    Me.ddlJenisAdjust.Enabled = False
                Else
                    Me.ddlJenisAdjust.Enabled = True
                End If

            End With
        End Sub

        ''' <summary>
        ''' This keeps the dropdowns in step with btnPreview1_Click, which skips gl and gp when
        ''' chkAllGrp is checked.
        ''' </summary>
        Private Sub chkAllGrp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllGrp.CheckedChanged

            With Me.chkAllGrp

                If .Checked Then
                    Me.ddlGrpStart.Enabled = False
                    Me.ddlGrpEnd.Enabled = False
                Else
                    Me.ddlGrpStart.Enabled = True
                    Me.ddlGrpEnd.Enabled = True
                End If

            End With

        End Sub

        ''' <summary>
        ''' Disables ddlJenisDistribusi while chkAllDist is checked, matching btnPreview1_Click,
        ''' which then sends no jt.
        ''' </summary>
        Private Sub chkAllDist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllDist.CheckedChanged
            With Me.chkAllDist

                If .Checked Then
                    Me.ddlJenisDistribusi.Enabled = False
                Else
                    Me.ddlJenisDistribusi.Enabled = True
                End If

            End With
        End Sub

        Private Sub txtItemMulai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtItemMulai.TextChanged

            Me._OpenItem(Me.txtItemMulai, Me.lblItemMulai)

        End Sub

        ''' <summary>
        ''' Writes the item's Nmdesc1 to the label. Blank text returns without touching the label,
        ''' and a code with no current record clears it.
        ''' </summary>
        Private Sub _OpenItem(ByVal txt As TextBox, ByVal lbl As Label)

            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _objInv As New inventoryItem

            With _objInv

                .KdBarang = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nmdesc1.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _objInv.Dispose()
            _objInv = Nothing

        End Sub

        Private Sub txtItemSampai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtItemSampai.TextChanged

            Me._OpenItem(Me.txtItemSampai, Me.lblItemSampai)

        End Sub

        ''' <summary>
        ''' Supplier lookup by KdSupplier that writes NamaSupplier. It follows the same blank and
        ''' not-found rules as _OpenItem.
        ''' </summary>
        Private Sub _OpenSupplier(ByVal txt As TextBox, ByVal lbl As Label)

            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _obj As New supplier

            With _obj

                .KdSupplier = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.NamaSupplier.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _obj.Dispose()
            _obj = Nothing

        End Sub

        ''' <summary>
        ''' Unlike the other lookups, a code that is not found also empties the text box, so the
        ''' user sees the code rejected.
        ''' </summary>
        Private Sub _OpenDokter(ByVal txt As TextBox, ByVal lbl As Label)
            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _obj As New Dokter

            With _obj
                .Kode = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nama.Value)
                Else
                    txt.Text = String.Empty
                    lbl.Text = String.Empty
                End If

            End With
            _obj.Dispose()
            _obj = Nothing

        End Sub


        Private Sub txtSuppStart_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuppStart.TextChanged

            Me._OpenSupplier(Me.txtSuppStart, Me.lblSuppStart)

        End Sub

        Private Sub txtSuppEnd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuppEnd.TextChanged

            Me._OpenSupplier(Me.txtSuppEnd, Me.lblSuppEnd)

        End Sub

        Private Sub txtGudangAsal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangAsal.TextChanged
            Me._OpenGudang(Me.txtGudangAsal, Me.lblGudangAsal)
        End Sub

        Private Sub txtGudangTujuan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangTujuan.TextChanged
            Me._OpenGudang(Me.txtGudangTujuan, Me.lblGudangTujuan)
        End Sub

        Private Sub txtGudangStart_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangStart.TextChanged
            Me._OpenGudang(Me.txtGudangStart, Me.lblGudangStart)
        End Sub

        Private Sub txtGudangEnd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudangEnd.TextChanged
            Me._OpenGudang(Me.txtGudangEnd, Me.lblGudangEnd)
        End Sub

        Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As Label)

            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim _obj As New Instansi

            With _obj

                .Kdinstansi = Trim(txt.Text)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nminstansi.Value)
                Else
                    lbl.Text = String.Empty
                End If

            End With
            _obj.Dispose()
            _obj = Nothing

        End Sub

        Private Sub txtCabangAsal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCabangAsal.TextChanged
            Me._OpenCabang(Me.txtCabangAsal, Me.lblCabangAsal)
        End Sub

        Private Sub txtCabangTujuan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCabangTujuan.TextChanged
            Me._OpenCabang(Me.txtCabangTujuan, Me.lblCabangTujuan)
        End Sub

        Private Sub txtCabang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCabang.TextChanged
            Me._OpenCabang(Me.txtCabang, Me.lblCabang)
        End Sub

        ''' <summary>
        ''' Checking writes the default pair 000 and ZZZ and blanks both labels. Unchecking changes
        ''' nothing, so the pair stays until edited.
        ''' </summary>
        Private Sub chkSuppAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSuppAll.CheckedChanged

            If Me.chkSuppAll.Checked = True Then
                Me.txtSuppStart.Text = "000"
                Me.lblSuppStart.Text = ""

                Me.txtSuppEnd.Text = "ZZZ"
                Me.lblSuppEnd.Text = ""

            End If

        End Sub

        ''' <summary>
        ''' Both location lists are reloaded from the one chosen gudang, so they always offer the
        ''' same choices.
        ''' </summary>
        Private Sub ddlGudangId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudangId.SelectedIndexChanged
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAwal, Me.ddlGudangId.SelectedItem.Value.Trim, False)
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAkhir, Me.ddlGudangId.SelectedItem.Value.Trim, False)
        End Sub

        ''' <summary>
        ''' Same pattern as chkSuppAll, applied to the item range read by pd4 in btnPreview1_Click.
        ''' </summary>
        Private Sub chkAllItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllItem.CheckedChanged
            If Me.chkAllItem.Checked = True Then
                Me.txtItemMulai.Text = "000"
                Me.lblItemMulai.Text = ""

                Me.txtItemSampai.Text = "ZZZ"
                Me.lblItemSampai.Text = ""

            End If
        End Sub

        '' 3. Lap Stok Opname
        Private Sub txtgroupitemawal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtgroupitemawal.TextChanged

            ' Both group-item boxes pass the field group "GROUP" to _OpenGroupItem.
            Me._OpenGroupItem(Me.txtgroupitemawal, Me.lblgroupitemawal, "GROUP")

        End Sub

        '' 3. Lap Stok Opname
        Private Sub txtgroupitemakhir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtgroupitemakhir.TextChanged

            Me._OpenGroupItem(Me.txtgroupitemakhir, Me.lblgroupitemakhir, "GROUP")

        End Sub

        '' Laporan SO Multiple PIC
        Private Sub txtdataunitbagianawal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdataunitbagianawal.TextChanged
            ' The unit-bagian boxes pass "UNITRS". btnPreview1_Click sends their typed text as ubl
            ' and ubr when pd99 is visible.
            Me._OpenUnitBagian(Me.txtdataunitbagianawal, Me.lbldataunitbagianawal, "UNITRS")

        End Sub
        Private Sub txtdataunitbagianakhir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdataunitbagianakhir.TextChanged
            Me._OpenUnitBagian(Me.txtdataunitbagianakhir, Me.lbldataunitbagianakhir, "UNITRS")
        End Sub
        ''' <summary>
        ''' Normalises the day count to a whole number of at least 1.
        ''' </summary>
        Private Sub txtnhari_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnhari.TextChanged
            ' Val reads the leading number and yields 0 for text such as "abc". CInt rounds half
            ' to even, so "2.5" becomes 2 and "3.7" becomes 4. A number beyond the Integer range
            ' makes CInt throw.
            txtnhari.Text = CStr(CInt(Val(txtnhari.Text)))

            ' Zero and negatives are raised to 1, so "abc" ends up as "1".
            If Val(txtnhari.Text) < 1 Then
                txtnhari.Text = "1"
            End If
        End Sub

#Region "Code Penambahan"

        ''' <summary>
        ''' One handler serves both dropdowns, so a change to either re-evaluates the pair.
        ''' </summary>
        Private Sub ddlGudangAwal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudangAwal.SelectedIndexChanged, ddlGudangAkhir.SelectedIndexChanged
            If ddlGudangAwal.SelectedValue = ddlGudangAkhir.SelectedValue Then ''jika gudang awal sama dengan gudang akhir 
                CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiAwal, Me.ddlGudangAwal.SelectedValue, True)
                CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiAkhir, Me.ddlGudangAkhir.SelectedValue, True)
            Else
                ' When the two gudang differ, both location lists are emptied rather than
                ' disabled, as the text-box version does.
                Me.ddlLokasiAwal.Items.Clear()
                Me.ddlLokasiAkhir.Items.Clear()
            End If

        End Sub

        Private Sub ddlKdGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlKdGudang.SelectedIndexChanged
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.ddlKdGudang.SelectedValue.ToString, True)
        End Sub


        Private Sub ddlGudangIdSatu_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudangIdSatu.SelectedIndexChanged
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiIdAwalSatu, Me.ddlGudangIdSatu.SelectedValue.ToString, True)
        End Sub

#End Region


#Region "Toolbar, report explorer and the handlers of the Crystal panels"

        ''' <summary>
        ''' The toolbar shows only Print (setToolbarVisibleButton). A report of the explorer that
        ''' names a report file (rpt) opens in the report host's print preview with its fixed
        ''' parameters (par) and the values of the visible Crystal panels (*CR); any other report
        ''' opens its page on the report host as btnPreview1 does.
        ''' </summary>
        Private Sub CSSToolbar_CSSToolbarItemClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            ' Only Print is handled. Any other item raised by the toolbar does nothing here.
            Select Case e
                Case CSSToolbarItem.tidPrint
                    If Len(Trim(Me.Session_rpt)) > 0 Then
                        Me._PrintPreviewCR()
                    Else
                        ' Falls back to the same URL-building path as the preview button, passing
                        ' the sender through and empty event args.
                        Me.btnPreview1_Click(sender, EventArgs.Empty)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The where-clause values of the Crystal report, in the order of the panels: the fixed
        ''' parameters first, then each visible panel's choice ("%" where its "all" box is checked).
        ''' </summary>
        Private Sub _PrintPreviewCR()
            ' The report object collects positional parameters, so the order of the AddParameters
            ' calls below is the order the report receives them.
            Dim myRpt As New DRAVANIX.Common.BussinessRules.MyReport
            With myRpt
                .ReportCode = Me.Session_rpt.Trim
                ' The fixed parameters from the tree link go first and only when present. The True
                ' flag is passed only for them.
                If Len(Trim(Me.Session_par)) > 0 Then .AddParameters(Me.Session_par.Trim, True)
                ' pd1 adds two values, the start date and then the end date, both in
                ' month/day/year form.
                If pd1.Visible Then
                    .AddParameters(Format(Me.calStart.selectedDate, "MM/dd/yyyy"))
                    .AddParameters(Format(Me.calEnd.selectedDate, "MM/dd/yyyy"))
                End If
                If pd2.Visible Then .AddParameters(Format(Me.calDate.selectedDate, "MM/dd/yyyy"))
                ' pd14CR adds two parameters, gudang then location. Each one becomes "%"
                ' independently when its own all box is checked.
                If pd14CR.Visible Then
                    .AddParameters(_AllOr(chkAllGudang1CR, ddlKdGudangCR.SelectedValue))
                    .AddParameters(_AllOr(chkAllLokasi1CR, ddlLokasiCR.SelectedValue))
                End If
                If pd4aCR.Visible Then .AddParameters(_AllOr(chkAllItemCR, txtKdItemCR.Text))
                If pdGudangSingleCR.Visible Then .AddParameters(_AllOr(chkAllGudangCR, ddlGudangSingleCR.SelectedValue))
                If pd34CR.Visible Then .AddParameters(ddlJnsDistribusiCR.SelectedValue.Trim)
                If pd35CR.Visible Then .AddParameters(rbPasienTypeCR.SelectedValue.Trim)
                If pd60CR.Visible Then .AddParameters(_AllOr(chkAllGroupItemCR, ddlGroupItemCR.SelectedValue))
                If pd96CR.Visible Then .AddParameters(_AllOr(chkAllStatusPOCR, ddlStatusPOCR.SelectedValue))
                If pdSupplierCR.Visible Then .AddParameters(_AllOr(chkAllSupplierCR, txtSupplierCR.Text))
                If pdPdLineCR.Visible Then .AddParameters(_AllOr(chkAllPdLineCR, ddlPdLineCR.SelectedValue))
                ' The preview URL is built from the request's Host and the literal "pharmacy" and
                ' written straight into the response.
                Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
                ' Dispose runs only after the response has been written. An exception above would
                ' skip it.
                .Dispose()
            End With
            myRpt = Nothing
        End Sub

        ''' <summary>
        ''' Checked gives "%", otherwise the trimmed value. For example, an unchecked box with " A01
        ''' " gives "A01".
        ''' </summary>
        Private Shared Function _AllOr(ByVal chkAll As CheckBox, ByVal value As String) As String
            If chkAll.Checked Then Return "%"
            Return Trim(value)
        End Function

        ''' <summary>
        ''' Fills trvReport with the reports of the user's group (Report.SelectByUserGroupID), each
        ''' under its parent report. A header report is a folder; any other report links to this page
        ''' with its filter panels (ReportParameter, e.g. pd1=True&amp;pd14CR=True), its caption (rc),
        ''' its page on the report host (returnUrl) and its report file (rpt).
        ''' </summary>
        Private Sub GenerateReportExplorer()
            ' The report list is filtered by LoggedOnUserGroupID. The business object is disposed
            ' as soon as the table is read.
            Dim oReport As New Report
            oReport.UserGroupID = LoggedOnUserGroupID
            Dim dt As DataTable = oReport.SelectByUserGroupID()
            oReport.Dispose()
            oReport = Nothing

            ' The tree is cleared before the null check, so a missing table leaves it empty rather
            ' than stale.
            trvReport.Nodes.Clear()
            If dt Is Nothing Then Exit Sub
            ' Nodes are keyed by trimmed ReportID. A repeated ID overwrites the earlier entry.
            Dim nodes As New Dictionary(Of String, TreeNode)
            For Each dr As DataRow In dt.Rows
                Dim node As New TreeNode(ProcessNull.GetString(dr("ReportCaption")).Trim, ProcessNull.GetString(dr("ReportID")).Trim)
                ' isHeader rows only expand on click and get no link, so a header's own URL
                ' columns are ignored.
                If ProcessNull.GetBoolean(dr("isHeader")) Then
                    node.SelectAction = TreeNodeSelectAction.Expand
                Else
                    ' For example, ReportParameter "pd1=True" and caption "Lap Stok" give
                    ' "...Reports.aspx?pd1=True&rc=Lap+Stok&returnUrl=...&rpt=...". An empty
                    ' ReportParameter leaves "?&rc=".
                    node.NavigateUrl = UrlBase & "/Reports.aspx?" & ProcessNull.GetString(dr("ReportParameter")).Trim & _
                        "&rc=" & HttpUtility.UrlEncode(node.Text) & _
                        "&returnUrl=" & HttpUtility.UrlEncode(ProcessNull.GetString(dr("Url")).Trim) & _
                        "&rpt=" & HttpUtility.UrlEncode(ProcessNull.GetString(dr("ReportFileName")).Trim)
                End If
                nodes(node.Value) = node
            Next
            ' A second pass attaches children, so a child row may come before its parent in the
            ' table.
            For Each dr As DataRow In dt.Rows
                Dim parentID As String = ProcessNull.GetString(dr("ParentReportID")).Trim
                Dim node As TreeNode = nodes(ProcessNull.GetString(dr("ReportID")).Trim)
                ' A blank ParentReportID, or one not among this group's reports, puts the node at
                ' the top level instead of dropping it.
                If parentID.Length > 0 AndAlso nodes.ContainsKey(parentID) Then
                    nodes(parentID).ChildNodes.Add(node)
                Else
                    trvReport.Nodes.Add(node)
                End If
            Next
            ' Every folder starts open, so all reports the group can see are listed without
            ' clicking.
            trvReport.ExpandAll()
        End Sub

        ''' <summary>
        ''' Reloads the locations of the chosen warehouse, as ddlKdGudang does for pd14.
        ''' </summary>
        Private Sub ddlKdGudangCR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlKdGudangCR.SelectedIndexChanged
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasiCR, Me.ddlKdGudangCR.SelectedValue.ToString, True)
        End Sub

        Private Sub txtInstansiAwal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstansiAwal.TextChanged
            Me._OpenInstansi(Me.txtInstansiAwal, Me.lblInstansiAwal)
        End Sub

        Private Sub txtInstansiAkhir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstansiAkhir.TextChanged
            Me._OpenInstansi(Me.txtInstansiAkhir, Me.lblInstansiAkhir)
        End Sub

#End Region

        ''' <summary>
        ''' Hides seven toolbar buttons. Any button not named here keeps the toolbar's own default
        ''' visibility.
        ''' </summary>
        Private Sub setToolbarVisibleButton()

            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidNew) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrevious) = False
                .VisibleButton(CSSToolbarItem.tidNext) = False
            End With

        End Sub


    End Class
End Namespace
