' Lists inventory items filtered by ranges of gudang code, location and item code, plus a Therapi
' code and a ZatAktif code. On the first request it checks module access, wires the client-side
' lookup dialogs and sets the default ranges; later postbacks go to the text-change, dropdown,
' query and sort handlers. Each code box has a name box beside it, which a lookup helper fills by
' loading one record through a BussinessRules object. The query keeps the grid's DataView in
' session so the sort handler can re-sort it without querying again, which means a query has to
' run before any sort.
Namespace Web.secure.transaksi.Farmasi.Informasi.InformasiItem

    Partial Public Class InformasiItem
        Inherits PageBase

        ''' <summary>
        ''' Default code that PrepareScreen puts in both gudang boxes; nothing in this class assigns
        ''' it again.
        ''' </summary>
        Private _kdgudang As String = "000"
        Private _kdlokasi As String
        ''' <summary>
        ''' Key passed to the page's access check in Page_Load.
        ''' </summary>
        Private MODULE_ID As String = "83039"


#Region "Initialize Components and Page"
        ' ----------------------------------------------------------------
        ' Name	: InitializeComponent
        ' Desc	: method default
        '         initialized component
        '		  dari Designer.
        ' ----------------------------------------------------------------
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()

        End Sub
        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            ' CODEGEN: This method call is required by the Web Form Designer
            ' Do not modify it using the code editor.
            InitializeComponent()
        End Sub
#End Region

#Region "Page Load"
        ' ----------------------------------------------------------------
        ' Name	: Page_Load
        ' Desc	: -
        ' ----------------------------------------------------------------
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Defaults and client script attributes are set only on the first request; postbacks
            ' keep control state and only run the event handlers.
            If Page.IsPostBack Then
                ' do nothing
                Exit Sub
            End If
            ' The page's default indexer is asked whether MODULE_ID is permitted; a false result
            ' stops the page with the access-denied message.
            If Not Me(MODULE_ID) Then
                Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
            End If

            ' Each lookup button passes the ClientID of the box it fills, so the client dialog can
            ' write into the rendered control even when the server ID differs inside naming
            ' containers.
            lbtnGudangA.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKdGudangA.ClientID & "');")
            lbtnGudangB.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKdGudangB.ClientID & "');")
            lbtnBarangA.Attributes.Add("OnClick", "ShowDialogItem('" & txtKdBarangA.ClientID & "');")
            lbtnBarangB.Attributes.Add("OnClick", "ShowDialogItem('" & txtKdBarangB.ClientID & "');")
            lbtnTherapi.Attributes.Add("OnClick", "ShowDialogTherapi('" & txtKodeTherapi.ClientID & "');")
            ' Each key press sends the lookup URL variable, the box's current value and its
            ' ClientID to the client-side HookKeyCode function.
            txtKodeTherapi.Attributes.Add("OnKeyDown", "HookKeyCode(urltherapi,document.getElementById( '" & txtKodeTherapi.ClientID & "').value,'" & txtKodeTherapi.ClientID & "','kode');")
            lbtnKodeZatAktif.Attributes.Add("OnClick", "ShowDialogZatAktif('" & txtKodeZatAktif.ClientID & "');")
            txtKodeZatAktif.Attributes.Add("OnKeyDown", "HookKeyCode(urlzataktif,document.getElementById('" & txtKodeZatAktif.ClientID & "').value,'" & txtKodeZatAktif.ClientID & "','Kode');")

            ' default screen
            PrepareScreen()

            ' databind
            Me.DataBind()
        End Sub
#End Region


        ''' <summary>
        ''' Entering the A code copies it to B and refreshes both name boxes, so one code becomes a
        ''' one-value range: A = G01 gives G01..G01, and CheckSameWarehouse then loads both location
        ''' lists.
        ''' </summary>
        Private Sub txtKdGudangA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKdGudangA.TextChanged
            _OpenGudang(sender, lblKdGudangA) 'txtKdGudangA.TextChanged
            txtKdGudangB.Text = txtKdGudangA.Text
            _OpenGudang(txtKdGudangB, lblKdGudangB)
            CheckSameWarehouse()
        End Sub
        ''' <summary>
        ''' Only B's name box is refreshed, and the location lists are checked again because the
        ''' range may now span several codes.
        ''' </summary>
        Private Sub txtKdGudangB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKdGudangB.TextChanged
            _OpenGudang(sender, lblKdGudangB)
            CheckSameWarehouse()
        End Sub
        Private Sub ddlLokasiA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLokasiA.SelectedIndexChanged

            ' Mirrors location A into B, so the default location range is a single location.
            CommonFunction.SelectListItem(ddlLokasiB, ddlLokasiA.SelectedItem.Value.Trim)
        End Sub
        ''' <summary>
        ''' Same copy-into-B pattern as the gudang codes, but with no location step.
        ''' </summary>
        Private Sub txtKdBarangA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKdBarangA.TextChanged
            _OpenItem(sender, lblKdBarangA)
            txtKdBarangB.Text = txtKdBarangA.Text
            _OpenItem(txtKdBarangB, lblKdBarangB)
        End Sub
        Private Sub txtKdBarangB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKdBarangB.TextChanged
            _OpenItem(sender, lblKdBarangB)
        End Sub
        Private Sub btnQuery_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuery.Click
            Dim kdgudanga As String = Trim(txtKdGudangA.Text)
            Dim kdgudangb As String = Trim(txtKdGudangB.Text)
            Dim kdlokasia As String = String.Empty
            Dim kdlokasib As String = String.Empty
            Dim kdbaranga As String
            Dim kdbarangb As String
            Dim KdTherapi As String
            Dim KdZatAktif As String

            ' When ddlLokasiA has no selection, which happens after the lists are cleared, the
            ' full location range 000..ZZZ is sent.
            If IsNothing(ddlLokasiA.SelectedItem) Or IsNothing(ddlLokasiA.SelectedItem) Then
                kdlokasia = "000"
                kdlokasib = "ZZZ"
            Else
                kdlokasia = Trim(ddlLokasiA.SelectedItem.Value)
                kdlokasib = Trim(ddlLokasiB.SelectedItem.Value)
            End If

            kdbaranga = Trim(txtKdBarangA.Text)
            kdbarangb = Trim(txtKdBarangB.Text)
            KdTherapi = Trim(txtKodeTherapi.Text)
            KdZatAktif = Trim(txtKodeZatAktif.Text)

            ' All eight values are always passed here, so the optional defaults are unused on this
            ' path and an empty Therapi or ZatAktif box is sent as an empty string.
            UpdateViewgridInformasiItem(kdgudanga, kdgudangb, kdlokasia, kdlokasib, kdbaranga, kdbarangb, KdTherapi, KdZatAktif)
        End Sub
        Private Sub PrepareScreen()

            ' default value
            txtKdGudangA.Text = Trim(_kdgudang)
            txtKdGudangB.Text = Trim(_kdgudang)
            ' The name boxes are filled from _kdgudang before the code boxes are overwritten
            ' below.
            _OpenGudang(txtKdGudangA, lblKdGudangA)
            _OpenGudang(txtKdGudangB, lblKdGudangB)
            CommonFunction.SetDropDownLisToLokasi(ddlLokasiA, txtKdGudangA.Text.Trim, False)
            CommonFunction.SetDropDownLisToLokasi(ddlLokasiB, txtKdGudangB.Text.Trim, False)


            ' The code boxes are then reset to the open range 000..ZZZ and the location lists are
            ' emptied, so a first query covers every gudang and location; the name boxes keep the
            ' names found for _kdgudang.
            txtKdGudangA.Text = "000"
            txtKdGudangB.Text = "ZZZ"

            ddlLokasiA.Items.Clear()
            ddlLokasiB.Items.Clear()

            ' The lists are enabled but empty, so SelectedItem is Nothing and btnQuery falls back
            ' to the full location range.
            ddlLokasiA.Enabled = True
            ddlLokasiB.Enabled = True

            txtKdBarangA.Text = "000"
            txtKdBarangB.Text = "ZZZ"
        End Sub
        Private Sub CheckSameWarehouse()
            ' The comparison ignores case and surrounding spaces, so "g01 " and "G01" match; both
            ' lists are then loaded from A's locations.
            If UCase(Trim(txtKdGudangA.Text)) = UCase(Trim(txtKdGudangB.Text)) Then
                ddlLokasiA.Enabled = True
                ddlLokasiB.Enabled = True
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiA, Trim(txtKdGudangA.Text), False)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasiB, Trim(txtKdGudangA.Text), False)
            Else
                ' For different codes, the lists are cleared and disabled, and btnQuery sends
                ' 000..ZZZ as the location range.
                ddlLokasiA.Items.Clear()
                ddlLokasiB.Items.Clear()
                ddlLokasiA.Enabled = False
                ddlLokasiB.Enabled = False
            End If
        End Sub
        ''' <summary>
        ''' Runs SelectForInformasiItem with trimmed values and binds the grid to the table's
        ''' DefaultView. That same view object is stored in session, and BindDataGrid later sorts
        ''' and rebinds it.
        ''' </summary>
        Private Sub UpdateViewgridInformasiItem(Optional ByVal kdgudanga As String = "000", Optional ByVal kdgudangb As String = "ZZZ", Optional ByVal kdlokasia As String = "000", Optional ByVal kdlokasib As String = "ZZZ", Optional ByVal kdbaranga As String = "000", Optional ByVal kdbarangb As String = "ZZZ", Optional ByVal kdTherapi As String = "%", Optional ByVal kdZatAktif As String = "%")
            Dim oItem As New BussinessRules.inventoryItem
            Dim dt As DataTable

            dt = oItem.SelectForInformasiItem(Trim(kdgudanga), Trim(kdgudangb), Trim(kdlokasia), Trim(kdlokasib), Trim(kdbaranga), Trim(kdbarangb), Trim(kdTherapi), Trim(kdZatAktif))
            oItem.Dispose()
            oItem = Nothing

            gridInformasiItem.DataSource = dt.DefaultView
            gridInformasiItem.DataBind()

            'simpan ke session untuk keperluan sorting
            Session("DictatedDV") = dt.DefaultView


        End Sub
        ''' <summary>
        ''' Looks up the item by KdBarang and writes its trimmed Nmdesc1 to lbl. An empty code
        ''' returns early and leaves lbl unchanged; a code with no row clears lbl.
        ''' </summary>
        Private Sub _OpenItem(ByVal txt As TextBox, ByVal lbl As TextBox)
            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim loItem As New BussinessRules.inventoryItem
            With loItem
                .KdBarang = Trim(txt.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nmdesc1.Value)
                Else
                    lbl.Text = String.Empty
                End If
            End With
            loItem.Dispose()
            loItem = Nothing
        End Sub
        ''' <summary>
        ''' Same pattern as _OpenItem, using the gudang record and NmGudang.
        ''' </summary>
        Private Sub _OpenGudang(ByVal txt As TextBox, ByVal lbl As TextBox)
            If Len(Trim(txt.Text)) = 0 Then Exit Sub
            Dim loGudang As New BussinessRules.gudang
            With loGudang
                .KdGudang = Trim(txt.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.NmGudang.Value)
                Else
                    lbl.Text = String.Empty
                End If
            End With
            loGudang.Dispose()
            loGudang = Nothing
        End Sub

        ''' <summary>
        ''' Clicking a new column starts ascending; clicking the same column again toggles the
        ''' direction. For example, NmBarang gives "NmBarang asc", then "NmBarang desc", and
        ''' KdBarang next gives "KdBarang asc". Session starts with no values, so the first click
        ''' always counts as a new column.
        ''' </summary>
        Private Sub gridInformasiItem_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridInformasiItem.SortCommand
            Dim sortExpression As String = Session("SortExp")
            Dim sortDirection As String = Session("SortDir")

            If sortExpression <> e.SortExpression Then
                sortExpression = e.SortExpression
                sortDirection = "asc"
            Else
                If sortDirection = "asc" Then
                    sortDirection = "desc"
                Else
                    sortDirection = "asc"
                End If
            End If

            'remembering sort asc or desc in enough, because the dataview already there.
            Session("SortExp") = sortExpression
            Session("SortDir") = sortDirection

            BindDataGrid(sortExpression + " " + sortDirection)
        End Sub

        ''' <summary>
        ''' Sets the Sort of the session DataView to a string such as "KdBarang desc" and rebinds;
        ''' an empty string rebinds with the current order. It relies on btnQuery having stored the
        ''' view first.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dataView As DataView = Session("DictatedDV")
            If sortExpression.Length > 0 Then
                dataView.Sort = sortExpression
                Session("DictatedDV") = dataView
            End If
            gridInformasiItem.DataSource = dataView
            gridInformasiItem.DataBind()
        End Sub
        Private Sub txtKodeTherapi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeTherapi.TextChanged
            Dim txt As TextBox = CType(sender, TextBox)
            _openTherapi(txt.Text, lblNamaTherapi)

        End Sub
        ''' <summary>
        ''' Unlike _OpenItem, this has no empty check, so an empty code is still looked up and a
        ''' miss clears the name box.
        ''' </summary>
        Private Sub _openTherapi(ByVal kdTherapi As String, ByVal txt As TextBox)
            Dim o As New BussinessRules.TherapiHD
            With o
                .kdTherapi = Trim(kdTherapi)
                If o.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    txt.Text = .nmTherapi.Value
                Else
                    txt.Text = String.Empty
                End If
            End With
            o.Dispose()
            o = Nothing

        End Sub




        Private Sub txtKodeZatAktif_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeZatAktif.TextChanged
            Dim txt As TextBox = CType(sender, TextBox)
            _openZatAktif(txt.Text, txtNamaZatAktif)
        End Sub
        ''' <summary>
        ''' Same pattern as _openTherapi, reading nmZatAktif from the masterzataktif record into
        ''' txtNamaZatAktif.
        ''' </summary>
        Private Sub _openZatAktif(ByVal kdZatAktif As String, ByVal txt As TextBox)
            Dim o As New BussinessRules.masterzataktif
            With o
                .kdZatAktif = Trim(kdZatAktif)
                If o.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    txt.Text = .nmZatAktif.Value
                Else
                    txt.Text = String.Empty
                End If
            End With
            o.Dispose()
            o = Nothing
        End Sub

    End Class
End Namespace
