' Maintains the members registered under an institution: a member record has a patient number, a
' member number, an optional parent member with a relationship status, remarks, a membership
' number and an active flag. An institution code scopes every lookup. Changing that code reloads
' the institution's member list. Entering or picking a member number loads one record through
' _open. The toolbar saves, deletes, clears or steps to the next or previous record. Each helper
' creates its own business object, fills the key properties from the text boxes, queries and
' disposes it, so the text boxes are the only state shared between calls.
Imports System.Web
Imports System.Web.UI.WebControls

Namespace Web.Secure.Master
Partial Class AnggotaInstansi
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Property"

#End Region

#Region "Page Load"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request; on postbacks the controls keep their values and
        ' client attributes from view state.
        If Not Page.IsPostBack Then
            setToolbarVisibleButton()
            preparescreen(True)
            lbtnkdinstansi.Attributes.Add("OnClick", "ShowDialogInstansi('" & txtkdinstansi.ClientID & "');")
            txtkdinstansi.Attributes.Add("OnKeyDown", "HookKeyCode(urlbinstansi,document.getElementById('" & txtkdinstansi.ClientID & "').value,'" & txtkdinstansi.ClientID & "','nama');")
            ' The member-number dialog and key lookup also receive the institution code currently
            ' typed on the client, so the search is limited to that institution.
            lbtnNoAnggotaInstansi.Attributes.Add("OnClick", "ShowDialogNoAnggota('" & txtNoAnggotaInstansi.ClientID & "',document.getElementById('" & txtkdinstansi.ClientID & "').value);")
            txtNoAnggotaInstansi.Attributes.Add("OnKeyDown", "HookKeyCode(urlbanggotainst,document.getElementById('" & txtNoAnggotaInstansi.ClientID & "').value,'" & txtNoAnggotaInstansi.ClientID & "','NoAnggotaInst','&kdNI='+document.getElementById('" & txtkdinstansi.ClientID & "').value);")

            lbtnkdinstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & txtkdinstansi.ClientID & "');")
            txtkdinstansi.Attributes.Add("OnKeyDown", "HookKeyCode(urlbperusahaan,document.getElementById('" & txtkdinstansi.ClientID & "').value,'" & txtkdinstansi.ClientID & "','kdInstansi');")

            ' Fills the relationship-status list from the standard data group "hubklg".
            CommonFunction.SetDropDownLisToStdData(ddlStatusHubungan, "hubklg", True)
        End If
    End Sub

#End Region

#Region " methods "

    Private Sub txtkdinstansi_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtkdinstansi.TextChanged
        ' Clears the member fields but keeps the new institution code, and also blanks the member
        ' number, so the related-members grid is rebound with empty keys.
        preparescreen(False)
        txtNoAnggotaInstansi.Text = String.Empty
        ' If no institution matches the code, open_instansi returns an empty string and the label
        ' is blanked.
        lblnminstansi.Text = open_instansi(txtkdinstansi.Text.Trim())
        UpdateGrdView()
    End Sub

    Private Sub txtNoAnggotaInstansi_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoAnggotaInstansi.TextChanged
        ' Loads the exact record whose key is the institution code plus the typed number; if no
        ' single row matches, _open clears the form.
        _open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    Private Sub txtNoAnggotaParent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoAnggotaParent.TextChanged
        ' A member cannot be its own parent. For example, parent "A01" with member "A01" shows the
        ' message and empties the parent, which then also disables the status list below.
        If txtNoAnggotaParent.Text.Trim() = txtNoAnggotaInstansi.Text.Trim() Then
            CommonFunction.MsgBox(Me, "No. Anggota Parent Tidak Boleh Sama Dengan No. Anggota Instansi")
            txtNoAnggotaParent.Text = String.Empty
            lblnmAnggotaparent.Text = String.Empty
        Else
            lblnmAnggotaparent.Text = open_AnggotaParentName(txtNoAnggotaParent.Text.Trim())
        End If
        ' The relationship status only has meaning when a parent is set, so its list is enabled or
        ' disabled to match.
        If txtNoAnggotaParent.Text.Trim().Length > 0 Then
            ddlStatusHubungan.Enabled = True
        Else
            ddlStatusHubungan.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' With all = True the institution code and name are cleared as well; with False they are kept
    ''' so work continues within the same institution. Both grids are rebound from the cleared
    ''' fields.
    ''' </summary>
    Private Sub preparescreen(ByVal all As Boolean)
        If all Then
            txtkdinstansi.Text = String.Empty
            lblnminstansi.Text = String.Empty
        End If
        txtNoAnggotaInstansi.Text = String.Empty
        txtNoMembership.Text = String.Empty
        txtNamaAnggota.Text = String.Empty
        txtnorm.Text = String.Empty
        lblnmpasien.Text = String.Empty
        CommonFunction.SelectListItem(ddlStatusHubungan, String.Empty)
        txtKeterangan.Text = String.Empty
        txtNoAnggotaParent.Text = String.Empty
        lblnmAnggotaparent.Text = String.Empty

        ' Unlocks the patient number, which _open locks after loading an existing record.
        txtnorm.ReadOnly = False

        chkAktif.Checked = True
        UpdateGrdView()
        UpdateGrdViewTerkait()
    End Sub

    Private Sub _Delete()
        ' Nothing is deleted without an institution code; the member number is passed as it
        ' stands.
        If Len(txtkdinstansi.Text.Trim()) = 0 Then
            Exit Sub
        End If
        Dim [myClass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        With [myClass]
            .KdInstansi = txtkdinstansi.Text.Trim()
            .NoAnggotaInst = txtNoAnggotaInstansi.Text.Trim()
            .Delete()
        End With
        [myClass].Dispose()
        [myClass] = Nothing
    End Sub


    Private Sub Save()

        Dim [myClass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        Dim New_Ctr As String
        Dim Sudah_Ada As Boolean

        With [myClass]
            .Norm = txtnorm.Text.Trim()
            .KdInstansi = txtkdinstansi.Text.Trim()
            ' An empty member number means a new member: the business object supplies the next
            ' number, and it is written back to the text box so the later _open reloads that
            ' record.
            If txtNoAnggotaInstansi.Text.Trim.Length = 0 Then
                New_Ctr = .SelectNewNoAnggotaInst.Trim()
                txtNoAnggotaInstansi.Text = New_Ctr.Trim()
            Else
                New_Ctr = txtNoAnggotaInstansi.Text.Trim()
            End If
            .NoAnggotaInst = New_Ctr.Trim()
            ' Uses a lookup by the key to decide between Update and Insert. The remaining fields
            ' are assigned after this lookup, so values it loads into the object do not replace
            ' what the user entered.
            Sudah_Ada = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count <> 0
            .ParentNoAnggota = txtNoAnggotaParent.Text.Trim()

            .StatusHubungan = ddlStatusHubungan.SelectedItem.Value.Trim()
            .Aktif = chkAktif.Checked
            .Keterangan = txtKeterangan.Text.Trim
            .NoMembership = txtNoMembership.Text.Trim()
            .NamaAnggota = txtNamaAnggota.Text.Trim()


            If Sudah_Ada Then
                .Update()
            Else
                .Insert()
            End If
            .Dispose()
        End With
        [myClass] = Nothing

        ' Reloads the saved record so the form shows what was stored, including the read-only
        ' patient number and the related-members grid.
        _open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

    End Sub
    Private Sub _open(ByVal recstatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim [myClass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        With [myClass]
            .KdInstansi = txtkdinstansi.Text.Trim()
            ' Sets the institution name from the code as typed, before any Next or Previous move
            ' can change the code.
            lblnminstansi.Text = open_instansi(txtkdinstansi.Text.Trim())
            .NoAnggotaInst = txtNoAnggotaInstansi.Text.Trim()
            ' recstatus applies to the current institution code and member number. CurrentRecord
            ' finds that key, while NextRecord and PreviousRecord move from it. The form is filled
            ' only when exactly one row comes back.
            If .SelectOne(recstatus).Rows.Count = 1 Then
                txtnorm.Text = .Norm.Value.Trim()
                ' The patient label shows the member name held on the record.
                lblnmpasien.Text = .NamaAnggota.Value.Trim()
                txtkdinstansi.Text = .KdInstansi.Value.Trim()
                txtNoAnggotaInstansi.Text = .NoAnggotaInst.Value.Trim()
                txtNoAnggotaParent.Text = .ParentNoAnggota.Value.Trim()
                lblnmAnggotaparent.Text = open_AnggotaParentName(txtNoAnggotaParent.Text.Trim())
                CommonFunction.SelectListItem(ddlStatusHubungan, .StatusHubungan.Value.Trim())
                txtKeterangan.Text = .Keterangan.Value.Trim
                txtNoMembership.Text = .NoMembership.Value.Trim()
                txtNamaAnggota.Text = .NamaAnggota.Value.Trim()

                ' A loaded record keeps its patient number; it stays locked until preparescreen
                ' runs.
                txtnorm.ReadOnly = True

                chkAktif.Checked = .Aktif.Value
                txtTglBerlaku.Text = .TglExpired.Value.ToString

            Else
                preparescreen(False)
            End If
            If txtNoAnggotaParent.Text.Trim.Length > 0 Then
                ddlStatusHubungan.Enabled = True
            Else
                ddlStatusHubungan.Enabled = False
            End If
            ' Rebinds the members whose parent is the member just loaded, or cleared.
            UpdateGrdViewTerkait()
        End With
        [myClass].Dispose()
        [myClass] = Nothing
    End Sub
    Private Function open_instansi(ByVal _sKdinstansi As String) As String
        Dim [myClass] As New DRAVANIX.BussinessRules.Instansi
        open_instansi = String.Empty
        With [myClass]
            .Kdinstansi = _sKdinstansi.Trim()
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then open_instansi = .Nminstansi.Value.Trim()
        End With
        [myClass].Dispose()
        [myClass] = Nothing

    End Function
    Private Function open_AnggotaParentName(ByVal _sNoanggota As String) As String
        Dim [myclass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        open_AnggotaParentName = String.Empty
        With [myclass]
            ' The parent is looked up within the institution currently entered, so a number from
            ' another institution yields an empty name.
            .KdInstansi = txtkdinstansi.Text.Trim()
            .NoAnggotaInst = _sNoanggota.Trim()
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then open_AnggotaParentName = .NamaAnggota.Value.Trim()
        End With
        [myclass].Dispose()
        [myclass] = Nothing
    End Function
    Private Sub UpdateGrdView()
        Dim [myClass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        Dim objTable As DataTable
        With [myClass]
            .KdInstansi = txtkdinstansi.Text.Trim()
            ' Lists every member of the entered institution for the main grid.
            objTable = .SelectByInstansiNo
            grdAnggotaInstansi.DataSource = objTable.DefaultView
            grdAnggotaInstansi.DataBind()
            .Dispose()
        End With
        [myClass] = Nothing
    End Sub
    Private Sub UpdateGrdViewTerkait()
        Dim [myClass] As New DRAVANIX.BussinessRules.AnggotaInstansi
        Dim objTable As DataTable
        With [myClass]
            ' Without a member number the institution key is also sent empty, so the parent query
            ' runs with both keys blank.
            If txtNoAnggotaInstansi.Text.Trim.Length = 0 Then
                .KdInstansi = String.Empty
            Else
                .KdInstansi = txtkdinstansi.Text.Trim()
            End If
            .ParentNoAnggota = txtNoAnggotaInstansi.Text.Trim()
            objTable = .SelectByParentNo
            grdAnggotaInstansiTerkait.DataSource = objTable.DefaultView
            grdAnggotaInstansiTerkait.DataBind()
            .Dispose()
        End With
        [myClass] = Nothing
    End Sub
#End Region

#Region " Toolbar "
    ''' <summary>
    ''' The page's only buttons: Save and Delete write the member shown and refresh the institution's
    ''' list, New clears the form, and Next and Previous browse the members of the institution.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
        End With
    End Sub
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                preparescreen(True)
            Case CSSToolbarItem.tidSave
                Save()
                ' Rebinds the institution's list so a newly inserted member appears in it.
                UpdateGrdView()
            Case CSSToolbarItem.tidDelete
                _Delete()
                ' Clears the form after deletion but keeps the institution, and both grids are
                ' rebound without the deleted row.
                preparescreen(False)
            Case CSSToolbarItem.tidNext
                _open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
        End Select
    End Sub
#End Region

    Private Sub grdAnggotaInstansi_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles grdAnggotaInstansi.ItemCommand
        Select Case e.CommandName
            Case "__select"
                ' The selected row's member number is read from the text of its link button.
                Dim imb As LinkButton = CType(e.Item.FindControl("lbtnNoAnggotaInstansi"), LinkButton)
                txtNoAnggotaInstansi.Text = imb.Text.Trim()
                ' Calls the change handler directly, with no sender or arguments, so a grid
                ' selection loads the record the same way typing the number does.
                txtNoAnggotaInstansi_TextChanged(Nothing, Nothing)
        End Select
    End Sub

End Class
End Namespace
