' Runs a page for stock adjustments on pharmacy items. Each adjustment holds one item's quantity
' change in one warehouse and location. Toolbar clicks and text-change postbacks fill the form
' through _Open, _OpenGudang, _OpenItem and _GetQtyHarga, which read business-rule objects. Saving
' passes through _save, which checks the quantity, location status and the user's warehouse
' rights. For a new entry it builds the next "AD" number, then inserts or updates and can post the
' result. Once an adjustment is posted, the save, approve and delete buttons are hidden, and
' IsPosting blocks those actions on the server as well.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFramework.Utils
#End Region

Namespace Web.secure.transaksi.Farmasi.Stock.Penyesuaian


Public Class Penyesuaian
    Inherits PageBase


#Region " CLASS MEMBER DECLARATIONS "
    ''' <summary>
    ''' Module key used for the page access check, as the toolbar menu ID, and for the edit and
    ''' delete rights that decide which buttons show.
    ''' </summary>
    Private MODULE_ID As String = "83035"

    ''' <summary>
    ''' Default warehouse and location that PrepareScreen loads into the form when it is reset.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty
#End Region

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Required by the Web Form Designer
        Call InitializeComponent()
    End Sub

#Region " PAGE EVENT ROUTINES "
#Region " Form Designer Generated "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Access is checked on every request, postbacks included. Denial throws, so the page does
        ' not render.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' Toolbar setup and the client-side lookup handlers run only on the first request, not on
        ' postbacks.
        If Me.IsPostBack Then
            Exit Sub
        End If

        CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()

        'Jika Read Query String Kosong Diberi Isi
        Dim flagPrepare As Boolean = ReadQueryString()

        ' When ReadQueryString reports that nothing was prepared, PrepareScreen resets the form to
        ' its blank defaults.
        If flagPrepare Then

        Else
            PrepareScreen()

        End If

        ' Lookup dialogs and key handlers are attached by client ID, so the browser scripts write
        ' the chosen code back into the matching textbox; its TextChanged handler then fills the
        ' related fields on postback.
        lbtnNoAdjust.Attributes.Add("OnClick", _
           "ShowDialogPenyesuaian('" & Me.txtNoAdjust.ClientID & "');")

        Me.txtNoAdjust.Attributes.Add("OnKeyDown", _
           "HookKeyCode(" & "urlbpenyesuaian" & ",document.getElementById('" & Me.txtNoAdjust.ClientID & "').value,'" & Me.txtNoAdjust.ClientID & "','" & _
           "NoPenyesuaian" & "');")

        lbtnGudang.Attributes.Add("OnClick", _
           "ShowDialogGudang('" & Me.txtKodeGudang.ClientID & "');")

        Me.txtKodeGudang.Attributes.Add("OnKeyDown", _
           "HookKeyCode(" & "urlbgudang" & ",document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,'" & Me.txtKodeGudang.ClientID & "','" & _
           "Kode" & "');")

        lbtnBarang.Attributes.Add("OnClick", _
           "ShowDialogItem('" & Me.txtKodeBarang.ClientID & "');")

        Me.txtKodeBarang.Attributes.Add("OnKeyDown", _
           "HookKeyCode(" & "urlbitem" & ",document.getElementById('" & Me.txtKodeBarang.ClientID & "').value,'" & Me.txtKodeBarang.ClientID & "','" & _
           "Kode" & "');")

        ' The expiry dialog reads the warehouse, location and item values in the browser at click
        ' time, so it filters by whatever is on screen then, not by the values at page load.
        lbtnExpired.Attributes.Add("OnClick", _
          "sDlgBrgByGLE('" & _
          Me.txtExpired.ClientID & "'," & _
          "document.getElementById('" & Me.txtKodeGudang.ClientID & "').value," & _
          "document.getElementById('" & Me.ddlLokasi.ClientID & "').value," & _
          "document.getElementById('" & Me.txtKodeBarang.ClientID & "').value);")

        Me.DataBind()      'Database - Related: DataBinding dibutuhkan untuk inisialisasi ddl
    End Sub


#End Region
#Region " GRID EVENT ROUTINES "

#End Region

#Region " TEXT EVENT handlers "

    Private Sub txtNoAdjust_TextChanged(sender As Object, e As System.EventArgs) Handles txtNoAdjust.TextChanged
        ' Typing or choosing an adjustment number reloads the whole form from that stored record;
        ' an unknown number clears the form.
        Me._Open(DRAVANIXRecStatus.CurrentRecord)
    End Sub

    Private Sub txtKodeGudang_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        ' The location list must be rebuilt for the new warehouse before _GetQtyHarga runs,
        ' because that method reads the selected location and exits when there is none.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        Me._OpenGudang()
        Me._GetQtyHarga()
    End Sub
    Private Sub txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeBarang.TextChanged
        ' _OpenItem resets the stock quantity label to 0.00, so _GetQtyHarga must run after it to
        ' fill in the real balance.
        Me._OpenItem(DRAVANIXRecStatus.CurrentRecord)
        Me._GetQtyHarga()
    End Sub

#End Region
#Region " PAGE NAVIGATION "
    ''' <summary>
    ''' Void and Print are always hidden; Save and Approve follow the module's edit right and Delete
    ''' follows its delete right.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = AllowDelete(MODULE_ID.Trim)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick

        Select Case e
            ' Approve is a save with posting turned on. IsPosting checks the stored record, not
            ' the screen, so an entry posted meanwhile is still caught.
            Case CSSToolbarItem.tidApprove
                If Me.IsPosting Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                Else
                    Me._save(True)
                End If

            Case CSSToolbarItem.tidDelete
                If Me.IsPosting Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                Else
                    ' The form is reset after the delete call even when the delete does not
                    ' succeed or the number is blank.
                    Me._deleteNoAdjust()
                    Me.PrepareScreen()
                End If

            Case CSSToolbarItem.tidNew
                Me.PrepareScreen()

            Case CSSToolbarItem.tidNext
                Me._Open(DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                Me._Open(DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                If Me.IsPosting Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    ' Reloading the posted record shows the posting panel and hides the edit
                    ' buttons again.
                    Me._Open(DRAVANIXRecStatus.CurrentRecord)
                Else
                    Me._save()
                End If
        End Select

    End Sub

    Private Function ReadQueryString() As Boolean
    End Function

    ''' <summary>
    ''' Resets the form for a new entry. The location list is rebuilt from the default warehouse
    ''' before the default location is selected, and the toolbar goes back to the rights-based
    ''' buttons.
    ''' </summary>
    Private Sub PrepareScreen()
        'set default value
        txtNoAdjust.Text = String.Empty
        txtTanggal.Text = Format(Now, "dd-MM-yyyy")
        txtKodeGudang.Text = Trim(_kdgudang)
        Me._OpenGudang()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        CommonFunction.SelectListItem(ddlLokasi, Trim(_kdlokasi))
        txtKodeBarang.Text = String.Empty
        txtNamaBarang.Text = String.Empty
        lblQtyStOpname.Text = "0.00"
        ddlSatuan.Items.Clear()
        txtExpired.Text = String.Empty
        CommonFunction.SetDropDownLisToStdData(ddlKeterangan, "KETADJ", False)
        lblQtySt.Text = "0.00"
        lblSatSt.Text = String.Empty
        lblSatBs.Text = String.Empty
        lblHargaStockNow.Text = "0.00"
        lblHargaDasarNow.Text = "0.00"
        lblHargaDasarBNow.Text = "0.00"
        lblHargaAkhir.Text = "0.00"
        lblHargaDasarPPnNow.Text = "0.00"

        Me.setToolbarVisibleButton()
        CommonFunction.ShowPanel(pnlPosting, False)

        CommonFunction.Focus(Me, Me.txtKodeGudang.ClientID)

    End Sub
#End Region

    Private Sub GetKeterangan()

    End Sub

#Region " METHODS "
    ''' <summary>
    ''' Looks the current number up in storage. If no row is found, as for an unsaved entry with a
    ''' blank number, the entry counts as not posted.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim oPenyesuaian As New BussinessRules.penyesuaian
        With oPenyesuaian
            .NoAdjust = Me.txtNoAdjust.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                IsPosting = .Posting.Value
            Else
                IsPosting = False
            End If
        End With
        oPenyesuaian.Dispose()
        oPenyesuaian = Nothing
    End Function
    ''' <summary>
    ''' Shows the posting notice and hides every button that could change the record, matching the
    ''' posted branch of _Open.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        CommonFunction.ShowPanel(Me.pnlPosting, True)
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub
    ''' <summary>
    ''' Loads an adjustment into the form. A non-blank Max replaces the number in the textbox, which
    ''' lets _save open a number it has just generated before the textbox holds it. recStatus
    ''' chooses the current, next or previous record.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")
        Dim oPenyesuaian As New BussinessRules.penyesuaian
        With oPenyesuaian
            If Len(Trim(Max)) = 0 Then
                .NoAdjust = Me.txtNoAdjust.Text
            Else
                .NoAdjust = Trim(Max)
            End If
            ' StOpname is set to False here and in _save, so lookups and saves use the same
            ' filter.
            .StOpname = False

            If .SelectOne(recStatus).Rows.Count > 0 Then

                Me.txtNoAdjust.Text = .NoAdjust.Value
                Me.txtTanggal.Text = Format(.TgAdjust.Value.Date, "dd-MM-yyyy")

                Me.txtKodeGudang.Text = .KdGudang.Value.Trim
                ' The warehouse's location list has to exist before the stored location can be
                ' selected in it.
                CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Trim(Me.txtKodeGudang.Text), False)
                Me._OpenGudang()
                CommonFunction.SelectListItem(ddlLokasi, Trim(.KdLokasi.Value))

                Me.txtKodeBarang.Text = Trim(.KdBarang.Value)
                Me.lblQtyStOpname.Text = Format(.QtyAdjust.Value, "#,##0.00")
                ' _OpenItem fills the unit list, so the stored unit can only be selected after it.
                Me._OpenItem(DRAVANIXRecStatus.CurrentRecord)

                CommonFunction.SelectListItem(ddlSatuan, Trim(.SatAdjust.Value))
                Me.txtExpired.Text = .Expired.Value


                CommonFunction.SetDropDownLisToStdData(Me.ddlKeterangan, "KETADJ", False)
                CommonFunction.SelectListItem(ddlKeterangan, Trim(.KetAdjust.Value))
                Me.txtCatatan.Text = .Catatan.Value.Trim

                ' Runs after _OpenItem because that method zeroes the stock quantity label.
                Me._GetQtyHarga()

                If .Posting.Value Then
                    CommonFunction.ShowPanel(pnlPosting, True)
                    With Me.CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                Else
                    CommonFunction.ShowPanel(pnlPosting, False)
                    Me.setToolbarVisibleButton()
                End If
            Else
                ' When Next or Previous finds no further record, the form is left as it is; only a
                ' failed CurrentRecord lookup clears the form.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If
                Me.txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                Me.txtNoAdjust.Text = String.Empty
                Me.txtKodeGudang.Text = String.Empty
                Me.txtNamaBarang.Text = String.Empty
                Me.ddlLokasi.Items.Clear()
                Me.txtKodeBarang.Text = String.Empty
                Me.txtNamaBarang.Text = String.Empty

                Me.lblQtyStOpname.Text = "0.00"
                Me.ddlSatuan.Items.Clear()
                Me.txtExpired.Text = String.Empty

                CommonFunction.SetDropDownLisToStdData(Me.ddlKeterangan, "KETADJ", False)
                Me.lblQtySt.Text = "0.00"
                Me.lblSatSt.Text = String.Empty
                Me.lblSatBs.Text = String.Empty

                Me.lblHargaStockNow.Text = "0.00"
                Me.lblHargaDasarNow.Text = "0.00"
                Me.lblHargaDasarBNow.Text = "0.00"
                Me.lblHargaAkhir.Text = "0.00"
                Me.lblHargaDasarPPnNow.Text = "0.00"
                Me.txtCatatan.Text = String.Empty


                Me.setToolbarVisibleButton()
                CommonFunction.ShowPanel(Me.pnlPosting, False)
            End If
        End With
        oPenyesuaian.Dispose()
        oPenyesuaian = Nothing

        GetKeterangan()

        Me.Page.DataBind()
    End Sub

    ''' <summary>
    ''' Deletes the record with the number in the textbox and resets the form on success; a blank
    ''' number does nothing.
    ''' </summary>
    Private Sub _deleteNoAdjust()
        If Len(Me.txtNoAdjust.Text.Trim) = 0 Then
            Exit Sub
        End If

        Dim oPenyesuaian As New BussinessRules.penyesuaian
        With oPenyesuaian
            .NoAdjust = Trim(Me.txtNoAdjust.Text)
            If .Delete Then
                Me.PrepareScreen()
            End If
        End With
        oPenyesuaian.Dispose()
        oPenyesuaian = Nothing
    End Sub

    ''' <summary>
    ''' Saves the form as a new or existing adjustment; with fposting it then posts the record. The
    ''' order is: validation, quantity and location checks, rights check, then number generation,
    ''' store, optional posting, and a final reload through _Open.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal bbatal As Boolean = False)
        Me.Page.Validate()

        If Not Page.IsValid Then
            Exit Sub
        End If

        'di set dulu, biar ga jadi qty tambah pas posting
        If Trim(lblQtyStOpname.Text) = 0 Then
            Throw New Exception("Maaf, Penyesuaian tidak bisa dilakukan, kuantitas penyesuaian anda 0")
        ElseIf Trim(lblQtyStOpname.Text) > 0 Then
            ' The location status check runs only when the "stlokasi" setting is "1".
            If GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
                Dim formtertentu As String = "1008"
                CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(formtertentu))

            End If
        ElseIf Trim(lblQtyStOpname.Text) < 0 Then
            If GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
                Dim formtertentu As String = "1009"
                CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(formtertentu))

            End If
        End If

        ' The user's group needs rights to this warehouse and location under the "FM_" prefix;
        ' without them the save stops with a message.
        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & txtNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If
        ' Posting needs a stored number, so a new entry must be saved once before it can be
        ' approved.
        If fposting = True And Len(Trim(txtNoAdjust.Text)) = 0 Then
            Throw New Exception("Maaf, Anda harus save dahulu sebelum posting transaksi")
        End If

        Dim IDPenyesuaian As String = ""
        Dim maxcounter As Integer = 1


        'Cek datanya sudah ada apa belloom
        Dim b As New BussinessRules.penyesuaian
        Dim bExist As Boolean = False


        With b
            'Cek Entry Data Baseline
            .NoAdjust = Trim(Me.txtNoAdjust.Text)
            .StOpname = False
            ' Whether the record already exists is decided before a new number is assigned. This
            ' result later chooses between Update and Insert.
            bExist = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            If Len(Trim(Me.txtNoAdjust.Text)) = 0 Then

                With New BussinessRules.penyesuaian
                    .StOpname = False
                    .NoAdjust = "AD%"
                    If .GetMaxNoAdjust(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        If Len(Trim(.NoAdjust.Value)) > 0 Then
                            'seharusnya pakai .Status.Value

                            If Mid(.NoAdjust.Value, 3, 2) < Format(Now, "yy") Then
                                ' The highest number is from an earlier year, so the counter
                                ' restarts: Format(1, "0#####") gives "000001", for example
                                ' AD25000001.
                                IDPenyesuaian = "AD" & Format(Now, "yy") & Format(maxcounter, "0#####")
                            ElseIf Mid(.NoAdjust.Value, 3, 2) = Format(Now, "yy") Then
                                ' Same year: the last six digits are incremented. For example,
                                ' AD24000123 becomes 123 + 1, then AD24000124.
                                IDPenyesuaian = "AD" & Format(Now, "yy") & Format(CInt(Right(.NoAdjust.Value.Trim, 6)) + 1, "0#####")
                            ElseIf Mid(.NoAdjust.Value, 3, 2) > Format(Now, "yy") Then
                                ' A stored number with a later year than the clock means the
                                ' server date is behind, so saving stops.
                                CommonFunction.MsgBox(Me, "Proses simpan tidak bisa dilanjutkan\nCek Kembali Tanggal di Komputer anda !") : Exit Sub
                            End If
                        Else
                            ' No number has been stored yet, so the first counter value of the
                            ' current year is used.
                            IDPenyesuaian = "AD" & Format(Now, "yy") & Format(maxcounter, "0#####")
                        End If
                    End If
                End With
                .NoAdjust = Trim(IDPenyesuaian)
            Else
                .NoAdjust = Trim(Me.txtNoAdjust.Text)

            End If
            .TgAdjust = CommonFunction.CDate(Me.txtTanggal.Text, "dd-MM-yyyy")

            .KdGudang = Trim(Me.txtKodeGudang.Text)
            .KdLokasi = Trim(Me.ddlLokasi.SelectedItem.Value)
            .KdBarang = Trim(Me.txtKodeBarang.Text)
            ' The adjustment amount is taken from the quantity label, the same value the sign
            ' checks above tested.
            .QtyAdjust = CDbl(Trim(Me.lblQtyStOpname.Text))
            .SatAdjust = Trim(Me.ddlSatuan.SelectedItem.Value)
            If Len(Trim(Me.txtExpired.Text)) > 0 Then
                .Expired = CommonFunction.DStr(CommonFunction.CDate(Trim(Me.txtExpired.Text), "dd-MM-yyyy"))
            Else
                .Expired = ""
            End If
            .KetAdjust = Trim(Me.ddlKeterangan.SelectedItem.Value)
            .KetOpname = ""
            .Status = ""
            ' Stores today's date with the time part removed.
            .Lupdate1 = DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now))
            .StOpname = False
            ' The current stock quantity, unit and stock price are stored with the adjustment;
            ' blank labels become 0 or an empty string.
            If Len(Trim(Me.lblQtySt.Text)) > 0 Then
                .QtyNow = CDbl(Trim(Me.lblQtySt.Text))
            Else
                .QtyNow = 0
            End If
            If Len(Trim(Me.lblSatSt.Text)) > 0 Then
                .SatNow = Trim(Me.lblSatSt.Text)
            Else
                .SatNow = ""
            End If

            If Len(Trim(Me.lblHargaStockNow.Text)) > 0 Then
                .HargaNow = CDbl(Trim(Me.lblHargaStockNow.Text))
            Else
                .HargaNow = 0
            End If

            .Catatan = Trim(Me.txtCatatan.Text)

            .Updater = Me.LoggedOnUserID

            If bExist Then
                .Update()
            Else

                ' A new adjustment is inserted only when the item already has history in this
                ' warehouse and location; otherwise the save is refused.
                If ._IfHistoryExist() = True Then
                    .Insert()
                Else
                    Throw New Exception("Maaf, Barang ini belum pernah ada transaksi di gudang dan lokasi ini, lakukan penambahan stock dengan menu inisialisasi")
                End If


            End If

            If fposting = True Then
                Dim objHistory As New BussinessRules.History
                objHistory.updater = Trim(Me.LoggedOnUserID)
                ' Posts under the stored number, which for a new entry is the number just
                ' generated.
                objHistory.DoPosting(BussinessRules.transType.adjustment, .NoAdjust.Value)

            End If

        End With
        b.Dispose()
        b = Nothing


        ' Reloads the saved record. IDPenyesuaian is blank for an existing entry, so _Open uses
        ' the textbox number; for a new entry it passes the generated number.
        Me._Open(DRAVANIXRecStatus.CurrentRecord, IDPenyesuaian)
    End Sub

    Private Sub _GetItem()

        Dim oItem As New BussinessRules.inventoryItem
        With oItem
            .KdBarang = Me.txtKodeBarang.Text
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If ddlSatuan.Items.Count > 0 Then
                    ddlSatuan.Items.Clear()
                End If
                If .Satuanbs.Value.Trim = .Satuankc.Value.Trim Then
                    ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                Else
                    ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                    ddlSatuan.Items.Add(.Satuanbs.Value.Trim)
                    CommonFunction.SelectListItem(ddlSatuan, Trim(.Satuankc.Value))
                End If

                txtNamaBarang.Text = Trim(.Nmdesc1.Value)

            Else
                ddlSatuan.Items.Clear()
                txtNamaBarang.Text = String.Empty
            End If
        End With
        oItem.Dispose()
        oItem = Nothing
    End Sub

    ''' <summary>
    ''' Fills only the stock quantity label, using the "saldo" of the first row for this item,
    ''' warehouse and location. If any of the three is missing, the labels are left unchanged.
    ''' </summary>
    Private Sub _GetQtyHarga()
        If Len(Trim(txtKodeBarang.Text)) = 0 Or Len(Trim(txtKodeGudang.Text)) = 0 Or IsNothing(ddlLokasi.SelectedItem) Then
            Exit Sub
        Else
            Dim objinventoryItem As New BussinessRules.inventoryItem
            With objinventoryItem
                Dim DT As DataTable = .CountSaldoByGdLokasi(Trim(txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                If DT.Rows.Count > 0 Then
                    lblQtySt.Text = CStr(DT.Rows(0).Item("saldo")).Trim
                Else
                    lblQtySt.Text = "0.00"
                End If


            End With
            objinventoryItem.Dispose()
            objinventoryItem = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Fills the item name, unit list and price labels from the item record; an unknown code clears
    ''' them. The small unit is preselected, and the stock quantity is reset to 0.00 until
    ''' _GetQtyHarga sets it.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIXRecStatus)
        'Panggil Open fields

        With New BussinessRules.inventoryItem
            .KdBarang = Trim(Me.txtKodeBarang.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                Me.txtNamaBarang.Text = .Nmdesc1.Value

                CommonFunction.SetDropDownLisToSatuan(ddlSatuan, Trim(Me.txtKodeBarang.Text), False)

                CommonFunction.SelectListItem(ddlSatuan, Trim(.Satuankc.Value))

                Me.lblQtySt.Text = "0.00"
                ' The unit labels show the display names of the small and large unit codes from
                ' the standard "SATUAN" list.
                Me.lblSatSt.Text = CommonFunction.GetNmUserFromSTDFIELDDT("SATUAN", .Satuankc)
                Me.lblSatBs.Text = CommonFunction.GetNmUserFromSTDFIELDDT("SATUAN", .Satuanbs)

                Me.lblHargaStockNow.Text = Format(.Hargastock.Value, "#,##0.00")
                Me.lblHargaDasarNow.Text = Format(.Hargadsr.Value, "#,##0.00")
                Me.lblHargaDasarBNow.Text = Format(.Hargadsrb.Value, "#,##0.00")
                ' Base price with the configured tax added: a base of 10000 with a rate of 11
                ' gives 10000 × 1.11 = 11,100.00.
                Me.lblHargaDasarPPnNow.Text = Format(CDbl(.Hargadsr.Value) * (1 + (HisConfiguration.SetVar_PPn / 100)), "#,##0.00")
                Me.lblHargaAkhir.Text = Format(.Hargaakh.Value, "#,##0.00")
            Else
                Me.txtNamaBarang.Text = String.Empty


                Me.ddlSatuan.Items.Clear()

                Me.lblQtySt.Text = "0.00"
                Me.lblSatSt.Text = String.Empty
                Me.lblSatBs.Text = String.Empty

                Me.lblHargaStockNow.Text = "0.00"
                Me.lblHargaDasarNow.Text = "0.00"
                Me.lblHargaDasarBNow.Text = "0.00"
                Me.lblHargaDasarPPnNow.Text = "0.00"
                Me.lblHargaAkhir.Text = "0.00"

            End If
        End With
    End Sub

    ''' <summary>
    ''' Shows the name of the warehouse code in the textbox, or clears the name when the code is not
    ''' found.
    ''' </summary>
    Private Sub _OpenGudang()
        'Panggil Open fields

        Dim oGudang As New BussinessRules.gudang
        With oGudang
            .KdGudang = Trim(Me.txtKodeGudang.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.txtNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                Me.txtNamaGudang.Text = String.Empty
            End If
        End With
        oGudang.Dispose()
        oGudang = Nothing
    End Sub

#End Region


End Class
End Namespace
