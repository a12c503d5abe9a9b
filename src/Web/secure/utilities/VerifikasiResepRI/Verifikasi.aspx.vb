' Lists two sets of records for a date range and a three-way filter, one in gridResep and one in
' gridRetur, and lets the user tick rows in both and send the ticked numbers together to
' dtTransaksi.UpdateTransaksiRI. Both grids are refilled by the same pair of loaders on first
' load, refresh, filter change and after processing. Each loader also caches its DataView in
' session, so the sort handlers can re-sort through BindDataGrid without a new query. Both grids
' share one sort column and direction, held in session.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.RawatInap
Imports System.Diagnostics.Debug


Namespace Web.secure.utilities.VerifikasiResepRI
Partial Public Class Verifikasi
    Inherits PageBase

    
    ''' <summary>
    ''' Key for the access check in Page_Load.
    ''' </summary>
    Private MODULE_ID As String = "84007"


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so a request without this right fails before
        ' any event handler runs.
        If (CBool(Me(MODULE_ID)) = False) Then
            Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        End If

        ' Defaults are set only on the first request; on postbacks the controls keep the user's
        ' dates and filter from view state.
        If Page.IsPostBack = True Then Exit Sub

        lblKeterangan.Visible = False

        'Buat Dropdown list--------------------------------------------
        caltglawal.selectedDate = DateTime.Now
        caltglakhir.selectedDate = DateTime.Now

        ' Clearing first leaves exactly three options; their values "0", "1" and "2" go unchanged
        ' to SelectAll_byPeriode in both loaders.
        ddlpilihan.Items.Clear()

        ddlpilihan.Items.Add(New ListItem("Belum Verifikasi", "0"))
        ddlpilihan.Items.Add(New ListItem("Sudah Verifikasi", "1"))
        ddlpilihan.Items.Add(New ListItem("Semua", "2"))

        ' The loaders read the calendars and ddlpilihan, so they must run after those defaults are
        ' set.
        _updateViewGridResep()
        _updateViewGridRetur()

        Me.DataBind()
    End Sub


    Private Sub btnProses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProses.Click
        ' Ticked rows from both grids go into this one table under the same "noresep" column, so
        ' the update gets resep and retur numbers in one list.
        Dim _dt As DataTable = create_tmptbl()

        For Each _dtg As DataGridItem In gridResep.Items
            Dim Pilih As CheckBox = CType(_dtg.FindControl("_chkPesan"), CheckBox)
            Dim noResep As Label = CType(_dtg.FindControl("_lblNoResep"), Label)
            If Pilih.Checked = True Then
                Dim dr As DataRow = _dt.NewRow
                dr("noresep") = noResep.Text.Trim

                _dt.Rows.Add(dr)
            End If
        Next

        For Each _dtg As DataGridItem In gridRetur.Items
            Dim Pilih As CheckBox = CType(_dtg.FindControl("_chkPesan"), CheckBox)
            ' The retur number is read from a LinkButton with a double-underscore ID, not from a
            ' Label as in the resep grid.
            Dim noRetur As LinkButton = CType(_dtg.FindControl("__lbtnNoRetur"), LinkButton)
            If Pilih.Checked = True Then
                Dim dr As DataRow = _dt.NewRow
                dr("noresep") = noRetur.Text.Trim

                _dt.Rows.Add(dr)
            End If
        Next

        Dim oclass As New dtTransaksi
        With oclass
            ' Called once with every ticked number; when nothing is ticked, the empty table is
            ' still passed.
            .UpdateTransaksiRI(_dt)
        End With
        oclass.Dispose()
        oclass = Nothing

        ' Reloading after the update lets rows whose state changed leave or join the list under
        ' the current filter.
        _updateViewGridResep()
        _updateViewGridRetur()

        ' Only the first, non-postback load hides this label.
        lblKeterangan.Visible = True
    End Sub

    Private Sub lBtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lBtnRefresh.Click
        _updateViewGridResep()
        _updateViewGridRetur()
    End Sub

    Private Sub ddlpilihan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlpilihan.SelectedIndexChanged
        _updateViewGridResep()
        _updateViewGridRetur()
    End Sub

    ''' <summary>
    ''' Queries by the calendar range and the filter value, binds gridResep, then caches the view
    ''' under "DictatedDV" for BindDataGrid.
    ''' </summary>
    Private Sub _updateViewGridResep()
        Dim dataTable As DataTable = New DataTable()

        Dim oData As ResepRiHd
        oData = New ResepRiHd()
        With oData
            .tglawal = caltglawal.selectedDate
            .tglakhir = caltglakhir.selectedDate
            ' Sends the trimmed option value, for example "2" when "Semua" is chosen.
            dataTable = .SelectAll_byPeriode(ddlpilihan.SelectedItem.Value.Trim)
        End With
        oData.Dispose()
        oData = Nothing

        gridResep.DataSource = dataTable.DefaultView
        gridResep.DataBind()

        ' The cached view is the one BindDataGrid later sorts, so a reload here drops any earlier
        ' sort order.
        Session("DictatedDV") = dataTable.DefaultView
    End Sub

    ''' <summary>
    ''' Same steps as the resep loader, using returResepRiHD and the cache key "DictatedDVRTR".
    ''' </summary>
    Private Sub _updateViewGridRetur()
        Dim dataTable As DataTable = New DataTable()

        Dim oData As returResepRiHD
        oData = New returResepRiHD()
        With oData
            .tglawal = caltglawal.selectedDate
            .tglakhir = caltglakhir.selectedDate
            dataTable = .SelectAll_byPeriode(ddlpilihan.SelectedItem.Value.Trim)
        End With
        oData.Dispose()
        oData = Nothing

        gridRetur.DataSource = dataTable.DefaultView
        gridRetur.DataBind()

        Session("DictatedDVRTR") = dataTable.DefaultView
    End Sub


    Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
        Select Case e.CommandName
            Case "__ResepDt"
                Dim noResep As Label = CType(e.Item.FindControl("_lblNoResep"), Label)

                ' Writes a script into the response that opens InfoResep.aspx in a new window,
                ' with the trimmed number as the nr query value.
                Response.Write("<script language=javascript>window.open('" & UrlBase & "/secure/utilities/VerifikasiResepRI/InfoResep.aspx?nr=" & noResep.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

        End Select
    End Sub

    Private Sub gridRetur_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridRetur.ItemCommand
        Select Case e.CommandName
            Case "__ReturDt"
                Dim noRetur As LinkButton = CType(e.Item.FindControl("__lbtnNoRetur"), LinkButton)

                ' Same as the resep handler, but opens InfoRetur.aspx with the number from the
                ' row's LinkButton.
                Response.Write("<script language=javascript>window.open('" & UrlBase & "/secure/utilities/VerifikasiResepRI/InfoRetur.aspx?nr=" & noRetur.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

        End Select
    End Sub


    Private Sub gridResep_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
        ' Only data rows are handled; header, footer and pager items are skipped.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
            ' DataItem is set only while binding. Items rebuilt from view state on a postback have
            ' none, so they exit here without the click handler or the colour.
            If drv Is Nothing Then Exit Sub

            Dim Pilih As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            ' Adds a call to the client-side colorRow function when the checkbox is clicked.
            Pilih.Attributes.Add("OnClick", "javascript:colorRow(this);")

            ' A row that is already checked when it is created gets the #ffd27a background.
            If Pilih.Checked Then
                e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffd27a")
            End If
        End If

    End Sub

    Private Sub gridRetur_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridRetur.ItemCreated
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
            If drv Is Nothing Then Exit Sub

            Dim Pilih As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            Pilih.Attributes.Add("OnClick", "javascript:colorRow(this);")

            If Pilih.Checked Then
                e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffd27a")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Schema of the table that btnProses_Click fills: one string column, "noresep".
    ''' </summary>
    Private Function create_tmptbl() As DataTable
        Dim dtTbl As New DataTable
        With dtTbl
            .Columns.Add("noresep", System.Type.GetType("System.String"))

        End With

        Return dtTbl
    End Function

    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        ' These session keys are shared with gridRetur_SortCommand.
        Dim _sortExpression As String = CStr(Session("SortExp"))
        Dim _sortDirection As String = CStr(Session("SortDir"))

        ' Worked trace: with no session values, a click on column X gives "X asc", a second click
        ' on X gives "X desc", and a third gives "X asc" again. A click on another column Y resets
        ' to "Y asc".
        If (_sortExpression <> e.SortExpression) Then
            _sortExpression = e.SortExpression
            _sortDirection = "asc"
        Else
            If (_sortDirection = "asc") Then
                _sortDirection = "desc"
            Else
                _sortDirection = "asc"
            End If
        End If

        Session("SortExp") = _sortExpression
        Session("SortDir") = _sortDirection

        BindDataGrid(_sortExpression & " " & _sortDirection, "RSP")
    End Sub

    ''' <summary>
    ''' grid must be "RSP" or "RTR"; any other value binds nothing. Rebinds from the session cache
    ''' and does not query again.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If (grid = "RSP") Then
            Dim dataView As DataView = CType(Session("DictatedDV"), DataView)

            If (sortExpression.Length > 0) Then
                ' Because the sorted view is stored back, later rebinds keep this order until a
                ' loader replaces the cached view.
                dataView.Sort = sortExpression

                Session("DictatedDV") = dataView
            End If

            gridResep.DataSource = dataView
            gridResep.DataBind()
        ElseIf (grid = "RTR") Then
            ' The retur grid's cached view, filled by _updateViewGridRetur.
            Dim dataView As DataView = CType(Session("DictatedDVRTR"), DataView)

            If (sortExpression.Length > 0) Then
                dataView.Sort = sortExpression

                Session("DictatedDVRTR") = dataView
            End If

            gridRetur.DataSource = dataView
            gridRetur.DataBind()
        End If
    End Sub

    Private Sub gridRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridRetur.SortCommand
        ' Reads the same keys as the resep grid, so the direction toggle carries over between the
        ' two grids when both sort on the same column name.
        Dim _sortExpression As String = CStr(Session("SortExp"))
        Dim _sortDirection As String = CStr(Session("SortDir"))

        If (_sortExpression <> e.SortExpression) Then
            _sortExpression = e.SortExpression
            _sortDirection = "asc"
        Else
            If (_sortDirection = "asc") Then
                _sortDirection = "desc"
            Else
                _sortDirection = "asc"
            End If
        End If

        Session("SortExp") = _sortExpression
        Session("SortDir") = _sortDirection

        ' "RTR" selects the retur cache and grid in BindDataGrid.
        BindDataGrid(_sortExpression & " " & _sortDirection, "RTR")
    End Sub


End Class
End Namespace
