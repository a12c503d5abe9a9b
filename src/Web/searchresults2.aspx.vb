' Shows a lookup popup that runs a search stored procedure chosen by the bt query value. Clicking
' a result row hands its first two columns back to the opening window through the client-side
' CloseWindow function. On first load, Page_Load takes the browse type, field name and search
' value from the query string and calls GenerateSearchData, which also fills the field drop-down
' through ShowFilterDlg; later postbacks from the filter link or button rebuild the criteria from
' the dialog controls. getSPSearchName turns the browse type into one procedure name, which is
' used both to run the search and to list its parameters as filterable fields. The three string
' fields are the state these methods share, and they are set again on every request before
' GenerateSearchData runs.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common

Namespace Web
Public Class searchresults2
    Inherits PageBase

    ''' <summary>
    ''' Page fields last for a single request only, so every handler that leads to
    ''' GenerateSearchData sets all three first; strSearchValue gets % wildcards only when it comes
    ''' from the dialog.
    ''' </summary>
    Dim strSearchValue As String
    Dim strFieldName As String
    Dim strBrowseType As String

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first request runs the search from the query string; postbacks leave any new
        ' search to the two apply handlers.
        If Not IsPostBack Then
            'Kita pasti dipanggil dari window lain, misalnya dari HP Entry
            'Jadi lihat data apa yang dimaksud, lalu kita tampilkan
            strBrowseType = Request.QueryString("bt")
            ' The sv value is passed on unchanged, so unlike dialog input it gets no % wrapping
            ' here and any wildcards must already be in the URL.
            strFieldName = Request.QueryString("fn")
            ' The call below passes True for bJustLoadSetting so the field list is filled first,
            ' and False for the apply flag so a too-large result shows the dialog without the
            ' too-many-results message.
            strSearchValue = Request.QueryString("sv")

            'Lalu lakukan query apa yang diminta oleh halaman yang memanggil
            'dan hasil query ditampilkan
            GenerateSearchData(False, True)

            'bind
            Page.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' bt is read from the query string again, since the URL survives the postback but the page
    ''' fields do not; the field comes from the drop-down that ShowFilterDlg filled, and True lets a
    ''' too-large result show pnlTooManyResults.
    ''' </summary>
    Private Sub linkApplyFilterDlg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkApplyFilterDlg.Click
        strBrowseType = Request.QueryString("bt")
        strFieldName = listFieldDlg.SelectedItem.Text
        ' Text containing * is taken as an explicit pattern, e.g. "ab*c" becomes "ab%c"; otherwise
        ' the trimmed text is wrapped, so " abc " becomes "%abc%" and empty input becomes "%%".
        If txtFilterValueDlg.Text.Contains("*") Then
            strSearchValue = txtFilterValueDlg.Text.Trim.Replace("*", "%")
        Else
            strSearchValue = "%" + txtFilterValueDlg.Text.Trim + "%"
        End If

        GenerateSearchData(True)
    End Sub

    ''' <summary>
    ''' Repeats the link handler's steps, so either control gives the same search for the same
    ''' dialog input.
    ''' </summary>
    Private Sub btnApplyFilterDlg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplyFilterDlg.Click
        strBrowseType = Request.QueryString("bt")
        strFieldName = listFieldDlg.SelectedItem.Text
        If txtFilterValueDlg.Text.Contains("*") Then
            strSearchValue = txtFilterValueDlg.Text.Trim.Replace("*", "%")
        Else
            strSearchValue = "%" + txtFilterValueDlg.Text.Trim + "%"
        End If

        GenerateSearchData(True)
    End Sub

    ''' <summary>
    ''' Goes from the too-many-results message back to the filter dialog; True makes ShowFilterDlg
    ''' only switch panels, keeping the existing field list, selection and typed value.
    ''' </summary>
    Private Sub ibtnBack_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnBack.Click
        ShowFilterDlg(True)
        CommonFunction.ShowPanel(pnlTooManyResults, False)
    End Sub

    ''' <summary>
    ''' Adds hover colouring and the click-to-return script to each data row; header, footer and
    ''' other item types are left alone.
    ''' </summary>
    Private Sub gridSearchResult_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSearchResult.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                'Add support rollover color
                Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
                ' DataItem is set only while the grid is being data-bound, so rows recreated on a
                ' postback without binding get no scripts from this handler.
                If drv Is Nothing Then Exit Select
                ' Column 0 of the row is returned as the key and column 1 as the display name, so
                ' every search procedure must put those two columns first.
                Dim _id As String = CType(drv.Row(0), String).Trim
                Dim _name As String = CType(drv.Row(1), String).Trim
                Dim strKutip As String = "'"

                ' Quotes in the name become spaces before encoding, e.g. A'B "C" becomes A B  C ,
                ' so the returned name never contains a quote character.
                _name = Replace(_name, "'", " ")
                _name = Replace(_name, """", " ")

                ' Hover highlights the row; mouseout restores the colour that matches the row
                ' type, #EEEEEE for normal rows and #DDDDDD for alternating rows.
                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.Color='#000000';this.focus;this.style.cursor='pointer';")

                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#EEEEEE';this.style.Color='#000000'")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#DDDDDD';this.style.Color='#000000'")
                End If
                ' Clicking a row calls the client-side CloseWindow with a two-element array of id
                ' and name; JavaScriptStringEncode escapes the values so they stay inside the
                ' single-quoted literals of the handler.
                e.Item.Attributes.Add("onclick", "CloseWindow(new Array('" + Global.System.Web.HttpUtility.JavaScriptStringEncode(_id) + "', '" + Global.System.Web.HttpUtility.JavaScriptStringEncode(_name) + "'))")

        End Select
    End Sub

    ''' <summary>
    ''' Builds the parameter arrays for the current browse type, runs the search and either binds
    ''' the grid or falls back to the filter dialog when the result is too large; bJustLoadSetting
    ''' refreshes the field list first, and _isClickedFromApplyButton decides whether the
    ''' too-many-results message appears.
    ''' </summary>
    Private Sub GenerateSearchData(ByVal _isClickedFromApplyButton As Boolean, Optional ByVal bJustLoadSetting As Boolean = False)

        ' Parallel arrays: element i of strProcsParameter names the parameter whose value is
        ' element i of strProcsValue; for every non-empty browse type, index 0 holds the user's
        ' field and search value.
        Dim strProcsValue(0) As String
        Dim strProcsParameter(0) As String
        ReDim strProcsParameter(0)
        ReDim strProcsValue(0)

        Dim objSearchEngine As Global.DRAVANIX.Web.SearchEngine = New Global.DRAVANIX.Web.SearchEngine
        Dim values As DataTable

        ' The first request fills the field list of the filter as well, so that the rows it lists
        ' can be filtered (the filter link reads listFieldDlg).
        If bJustLoadSetting Then ShowFilterDlg(False)

        ' These switches undo the panel changes ShowFilterDlg(False) just made, so on first load
        ' the results are shown with the filter panel, and the dialog returns only if the result
        ' is too large.
        CommonFunction.ShowPanel(SearchResultPanel, True)

        CommonFunction.ShowPanel(dialogPanel, False)
        CommonFunction.ShowPanel(filterPanel, True)

        ' Browse types tied to a parent record add one to three fixed parameters read from other
        ' query values, which the dialog cannot change; e.g. bt=figl1&kdg=G1&kdl=L2 sends the
        ' field and value plus kdgudang=G1 and kdlokasi=L2.
        Select Case strBrowseType
            ' An empty browse type sets nothing, leaving both single-element arrays with an unset
            ' element.
            Case ""
            Case "belicashpost"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdSupplier"
                strProcsValue(1) = Request.QueryString("gp")
            Case "frri1"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noreg"
                strProcsValue(1) = Request.QueryString("noreg")
            Case "resepritgl"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "tanggal"
                strProcsValue(1) = Request.QueryString("tgl")
            Case "reseprirsp"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noresep"
                strProcsValue(1) = Request.QueryString("noresep")
            Case "frfm1"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noreg"
                strProcsValue(1) = Request.QueryString("noreg")
            Case "firn1"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noretur"
                strProcsValue(1) = Request.QueryString("nort")
            Case "reseprifm"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noresep"
                strProcsValue(1) = Request.QueryString("nr")
            Case "reseprifmall"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noresep"
                strProcsValue(1) = Request.QueryString("nr")
            Case "fdistr1"
                ReDim strProcsParameter(1), strProcsValue(2)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "noterima"
                strProcsValue(1) = Request.QueryString("kdds")
            Case "figl1"
                ReDim strProcsParameter(2), strProcsValue(2)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdgudang"
                strProcsValue(1) = Request.QueryString("kdg")
                strProcsParameter(2) = "kdlokasi"
                strProcsValue(2) = Request.QueryString("kdl")
            Case "fisb"
                ' fisb and figl2 send the same three extra keys in a different order; each name
                ' still pairs with its value by index.
                ReDim strProcsParameter(3), strProcsValue(3)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdbarang"
                strProcsValue(1) = Request.QueryString("kdb")
                strProcsParameter(2) = "kdgudang"
                strProcsValue(2) = Request.QueryString("kdg")
                strProcsParameter(3) = "kdlokasi"
                strProcsValue(3) = Request.QueryString("kdl")
            Case "figl2"
                ReDim strProcsParameter(3), strProcsValue(3)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdgudang"
                strProcsValue(1) = Request.QueryString("kdg")
                strProcsParameter(2) = "kdlokasi"
                strProcsValue(2) = Request.QueryString("kdl")
                strProcsParameter(3) = "kdbarang"
                strProcsValue(3) = Request.QueryString("kdb")
            ' ftrm2 and kontrakprodusen share these parameters but map to different procedures in
            ' getSPSearchName.
            Case "ftrm2", "kontrakprodusen"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kode"
                ' Each "!~" in the kds value is turned back into "#"; a raw # cannot travel inside
                ' a query string value because the browser treats it as the start of the fragment.
                strProcsValue(1) = Request.QueryString("kds").Replace("!~", "#")
            Case "fcnttrm"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kode"
                strProcsValue(1) = Request.QueryString("bpb")
            Case "frps1"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kode"
                strProcsValue(1) = Request.QueryString("kds")
            Case "frps1forcn"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kode"
                strProcsValue(1) = Request.QueryString("kds")
            Case "fctr1"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "Supplier"
                strProcsValue(1) = Request.QueryString("kds")
            Case "fsmst"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdbarang"
                strProcsValue(1) = Request.QueryString("kds")
            Case "fpk4"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdcustomer"
                strProcsValue(1) = Request.QueryString("kdc")
            Case "fpenjcpost"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "KodeCustomer"
                strProcsValue(1) = Request.QueryString("kds")
            Case "fcntpenjc"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "Kode"
                strProcsValue(1) = Request.QueryString("bpb")
            Case "therapidet"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdTherapi"
                strProcsValue(1) = Request.QueryString("kdl")
            Case "itemperline"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdLine"
                strProcsValue(1) = Request.QueryString("gp")
            ' Two extra parameters here, nobukti and nopage, come from the nob and nop query
            ' values.
            Case "fikor1" ' Inventory Koreksi
                ReDim strProcsParameter(2), strProcsValue(2)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "nobukti"
                strProcsValue(1) = Request.QueryString("nob")
                strProcsParameter(2) = "nopage"
                strProcsValue(2) = Request.QueryString("nop")
            Case "reseprj" ' Resep Rawat Jalan
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "nobukti"
                strProcsValue(1) = Request.QueryString("nobukti")
            Case "reseprdbynobukti" ' Resep RD By Nobukti
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "nobukti"
                strProcsValue(1) = Request.QueryString("nobukti")
            Case "anginst"
                ReDim strProcsParameter(1), strProcsValue(1)
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
                strProcsParameter(1) = "kdinstansi"
                strProcsValue(1) = Request.QueryString("kdNI")
            ' Browse types not listed above send only the field and value.
            Case Else
                strProcsParameter(0) = strFieldName
                strProcsValue(0) = strSearchValue
        End Select

        ' The engine runs the procedure named by getSPSearchName with these arrays; its
        ' TotalRowsCount is read afterwards for both the limit check and the record labels.
        values = objSearchEngine.GenerateSearchData(getSPSearchName(), strProcsValue, strProcsParameter)

        'Cek apakah jumlah hasil query > dari hasil maksimal
        'Jika ya, tampilkan label
        If values.Columns.Count <= 0 And objSearchEngine.TotalRowsCount > 0 Then

            'Hasil query terlalu banyak
            'Lalu minta user masukkan kriteria yang lebih spesifik
            ShowFilterDlg(False)
            ' The message panel appears only after an explicit apply; on first load the user
            ' simply sees the dialog with the field list refreshed by ShowFilterDlg(False).
            CommonFunction.ShowPanel(pnlTooManyResults, _isClickedFromApplyButton)
            Exit Sub
        End If

        ' Hidden here so a message left from an earlier too-large search does not stay above a
        ' normal result.
        CommonFunction.ShowPanel(pnlTooManyResults, False)

        'Normal, tampilkan hasil query

        'Show informasi jumlah record keseluruhan
        lblInfo.Text = CType(objSearchEngine.TotalRowsCount, String) + " Record(s)"
        ' Both labels show the engine's total, e.g. a total of 37 gives "37 Record(s)".
        lblInfoInfoLebih.Text = CType(objSearchEngine.TotalRowsCount, String) + " Record(s)"

        ' Binding raises ItemCreated for each row while DataItem is set, which is when the hover
        ' and click scripts are attached.
        gridSearchResult.DataSource = values.DefaultView
        gridSearchResult.DataBind()

    End Sub

    ''' <summary>
    ''' Shows the filter dialog in place of the results; when _isFromResultPanel is False it also
    ''' rebuilds the field list from the search procedure's parameters and preselects a field for
    ''' the browse type.
    ''' </summary>
    Private Function ShowFilterDlg(ByVal _isFromResultPanel As Boolean) As Boolean

        CommonFunction.ShowPanel(SearchResultPanel, False)
        CommonFunction.ShowPanel(dialogPanel, True)
        CommonFunction.ShowPanel(filterPanel, False)

        If Not _isFromResultPanel Then
            ' The dialog offers the search procedure's own parameters, so the available fields
            ' change with the browse type.
            Dim paramList As DataTable = SearchEngine.GetParamList(getSPSearchName)


            ' Cleared first so repeated calls, such as after a too-large result, do not list the
            ' fields twice.
            If Not listFieldDlg.Items Is Nothing Then listFieldDlg.Items.Clear()

            If Not paramList Is Nothing Then
                If paramList.Rows.Count > 0 Then
                    Dim drArr As DataRow() = paramList.Select()
                    For Each dr As DataRow In drArr

                        ' Only parameters whose length value is 1024 or more are offered, with the
                        ' @ removed from both text and value; e.g. @Nama of length 1024 becomes
                        ' the item Nama, which the apply handlers later send back as the field
                        ' name.
                        If ProcessNull.GetInt32(dr("length")) >= 1024 Then
                            listFieldDlg.Items.Add(New ListItem(CType(dr("NAME"), String).Replace("@", ""), CType(dr("NAME"), String).Replace("@", "")))
                        End If
                    Next
                End If
            End If

            ' Picks a default field per browse type; each name given must match one of the items
            ' just listed, e.g. Nama, Tanggal or TglBayar.
            Select Case strBrowseType

                Case "fim1"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "fim2"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "fpm1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "ftrm1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fpc1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fvfak1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fretpemb"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frps1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frps1forcn"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fnc1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fpk1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "pn2"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fph1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fbb1"
                    CommonFunction.SelectListItem(listFieldDlg, "TglBayar")
                Case "fsp7", "produsen"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "frb2"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fdistr"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fstop1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fstop2"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "fpny1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frsp1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "reseprd"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frri1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frfm1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frodc1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frb1"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "frb2"
                    CommonFunction.SelectListItem(listFieldDlg, "Tanggal")
                Case "itemperline"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "pg_pg1"
                    CommonFunction.SelectListItem(listFieldDlg, "namapegawai")
                Case "fza"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "ri_rm1"
                    CommonFunction.SelectListItem(listFieldDlg, "Nama")
                Case "byrbebas"
                    CommonFunction.SelectListItem(listFieldDlg, "TglBayar")
                    ' Prefills today's date as dd-MM-yyyy with a trailing *, which the apply
                    ' handlers turn into a pattern ending in %, so the search matches values that
                    ' start with that date.
                    txtFilterValueDlg.Text = Format(Date.Now, "dd-MM-yyyy").Trim + "*"
                Case "mintabarang"
                    CommonFunction.SelectListItem(listFieldDlg, "TglMinta")
                    txtFilterValueDlg.Text = Format(Date.Now, "dd-MM-yyyy").Trim + "*"
                Case Else
                    ' Any other type reselects strFieldName, which is the fn query value on first
                    ' load or the field the user just searched on after a too-large result.
                    CommonFunction.SelectListItem(listFieldDlg, strFieldName)
            End Select
        End If

    End Function

    ''' <summary>
    ''' Maps the browse type to the search procedure name used by both GenerateSearchData and
    ''' ShowFilterDlg; any code not listed, including an empty one, reaches Case Else, and the
    ''' function returns Nothing.
    ''' </summary>
    Private Function getSPSearchName() As String

        Select Case strBrowseType
            Case "belicashpost"
                Return "spfm_view_PembelianCashPosting"
            Case "returPembCash"
                Return "spfm_view_ReturPembelianCash"
            Case "supplierRPembCash"
                Return "spfm_view_SupplierReturPembelianCash"
            Case "reseprdbynobukti"
                Return "spfm_View_ResepRdByNobukti"
            Case "reseprj"
                Return "spfm_View_ResepRJ"
            Case "fsl1"
                Return "spfm_view_statuslokasi"
            Case "fgd1"
                Return "spfm_view_gudang"
            Case "fgd2"
                Return "spfm_view_gudangall"
            Case "fim1"
                Return "spfm_view_item"
            Case "fim2"
                Return "spfm_view_itemall"
            Case "fim3"
                Return "spfm_view_ItemEmbalace"
            Case "flim1"
                Return "spfm_view_LineItem"
            Case "fpm1"
                Return "spfm_view_Pemesanan"
            Case "fsp1"
                Return "spfm_view_Supplier"
            Case "fsp2"
                Return "spfm_view_SupplierSome"
            Case "fsp3"
                Return "spfm_view_SupplierSp"
            Case "fsp4"
                Return "spfm_view_SupplierAll"
            Case "fsp5"
                Return "spfm_view_SupplierPBF"
            Case "fsp6"
                Return "spfm_view_SupplierProd"
            Case "fsp7"
                Return "spfm_view_SupplierCNote"
            Case "produsen"
                Return "sprs_view_Produsen"
            Case "kontrakprodusen"
                Return "spfm_view_noKontrakByProdusen"
            Case "fsp8"
                Return "spfm_view_SupplierReturPemb"
            Case "fsn1"
                Return "spfm_view_SATUAN"
            Case "fpe1"
                Return "spfm_view_Pesanan"
            Case "fmkup"
                Return "spfm_View_MarkUpHd"
            Case "fmr1"
                Return "spfm_View_MarkUpRuang"
            Case "ftrm1"
                Return "spfm_View_Penerimaan"
            Case "fctr1"
                Return "spfm_View_Counter"
            Case "frsp1"
                Return "spfm_View_Resep"
            Case "frsp1"
                Return "spfm_View_ResepRd"
            Case "dr1"
                Return "spfm_View_DokterSearch"
            Case "ri2"
                Return "spfm_View_RegistrasiHarian"

            Case "rri1"
                Return "spfm_View_RegistrasiRI"
            Case "fdistr"
                Return "spfm_View_Distribusi"
            Case "fdistr1"
                Return "spfm_View_DsPurchase"
            Case "fretpemb"
                Return "spfm_view_ReturPembelian"
            Case "fcnttrm"
                Return "spfm_view_CounterTerima"
            Case "ftrm2"
                Return "spfm_view_PenerimaanPosting"
            Case "fstop1"
                Return "spfm_View_StockOpname"
            Case "fstop2"
                Return "spfm_View_StockOpname_new"
            Case "fpny1"
                Return "spfm_View_Penyesuaian"
            Case "fnc1"
                Return "spfm_View_NotaCredit"
            Case "fprod"
                Return "spfm_view_Produksi"
            Case "fvfak1"
                Return "spfm_View_VoucherFaktur"
            Case "figl1"
                Return "spfm_View_SaldoInventoryByGdLokasi"

            Case "fisb"
                Return "spfm_View_SaldoInventoryBySubsGdLokasi"
            Case "figl2"
                Return "spfm_View_SaldoInventoryByGdLokasiExpired"
            Case "ii1"
                Return "spfm_View_Instansi"
            Case "fpc1"
                Return "spfm_View_PembCash"
            Case "frr1"
                Return "spfm_View_ReturRsp"
            Case "returrd"
                Return "spfm_View_ReturRspRd"
            Case "fph1"
                Return "spfm_View_PembHutang"
            Case "frps1"
                Return "spfm_View_ReturPembBySupp"
            Case "frps1forcn"
                Return "spfm_View_ReturPembBySupp_ForCN"
            Case "ffor1"
                Return "spfm_View_Formula"
            Case "fem1"
                Return "spfm_View_Embalace"
            Case "frb1"
                Return "spfm_View_ResepBebas"
            Case "frb2"
                Return "spfm_View_ResepBebasUnPost"
            Case "frb4"
                Return "spfm_View_ResepBebasPost"
            Case "fpk1"
                Return "spfm_View_Pemakaian"
            Case "fgr1"
                Return "spfm_View_Penggantian"
            Case "firn1"
                Return "spfm_View_BarangReturByNoRetur"
            Case "reseprifm"
                Return "spfm_View_NomorFmByNoResep"
            Case "reseprifmall"
                Return "spfm_View_NomorFmByNoResep_All"
            Case "fmk1"
                Return "spfm_View_MarkUpKelas"
            Case "frri1"
                Return "spfm_View_ResepRI"
            Case "resepritgl"
                Return "spfm_View_ResepRI_PerTanggal"
            Case "reseprirsp"
                Return "spfm_View_ResepRI_PerResep"
            Case "resepriall"
                Return "spfm_View_ResepRI_All"
            Case "frfm1"
                Return "spfm_View_ResepFM"
            Case "frodc1"
                Return "spfm_view_ResepOdc"
            Case "frrri1"
                Return "spfm_view_ReturRspRI"
            Case "frrodc1"
                Return "spfm_View_ReturRspODC"
            Case "frri2"
                Return "fm_vwResepRI"
            Case "ftrkn1"
                Return "spfm_View_TRKonsinyasi"
            Case "fvfak2"
                Return "spfm_View_TFKonsinyasi"
            Case "fkkon1"
                Return "spfm_View_KembaliKonsinyasi"
            Case "frb2"
                Return "spfm_View_ResepBebasUnPost"
            Case "fbb1"
                Return "spfm_View_BayarBebas"

            Case "fretb1"
                Return "spfm_View_ReturBebas"
            Case "ftrm3"
                Return "spfm_View_PenerimaanUpdate"
            Case "frb3"
                Return "spfm_View_ResepBebasRetur"
            Case "atur"
                Return "spfm_View_Aturan"
            Case "fmtg1"
                Return "spfm_View_PermintaanPerGudang"
            Case "therapi"
                Return "spfm_View_Therapi"
            Case "therapidet"
                Return "spfm_View_TherapiDetail"
            Case "keltherapi"
                Return "spfm_View_KelompokTherapi"
            Case "fza"
                Return "spfm_View_ZatAktif"

            Case "drgint"
                Return "spfm_View_DrugInteraction"
            Case "sdeff"
                Return "spfm_View_SideEffect"
            Case "msr"
                Return "spfm_View_MeasureToTake"
            Case "indikasi"
                Return "spfm_View_Indikasi"
            Case "fcustomer"
                Return "spfm_View_Customer"
            Case "fpr"
                Return "spfm_View_PR"
            Case "pk1"
                Return "spfm_View_Poli"
            Case "fpk2"
                Return "spfm_View_PenjualanC"
            Case "fpk3"
                Return "spfm_View_PembayaranPenjualanC"
            Case "fpk4"
                Return "spfm_View_PenjualanCByCustomer"
            Case "fsmst"
                Return "spfm_View_SupplierMatriksItem"
            Case "fretpenjc"
                Return "spfm_View_ReturPenjC"
            Case "fcustrpembc"
                Return "spfm_View_CustomerReturPenjC"
            Case "fpenjcpost"
                Return "spfm_View_PenjCPosting"
            Case "fcntpenjc"
                Return "spfm_View_CounterPenjC"

            Case "std1"
                Return "spfm_View_TransID"

            ' byrbebas and fbb1 use the same procedure; they differ only in ShowFilterDlg, where
            ' byrbebas also prefills today's date.
            Case "byrbebas"
                Return "spfm_View_BayarBebas"
            Case "rspbyrbebas"
                Return "spfm_View_ResepBayarBebas"
            Case "regri"
                Return "spfm_View_RegistrasiRawatInap"
            Case "regrj"
                Return "spfm_View_RegistrasiRawatJalan"
            Case "regrd"
                Return "spfm_View_RegistrasiRawatDarurat"
            Case "reseprd"
                Return "spfm_View_ResepRD"
            Case "mintabarang"
                Return "spfm_view_PermintaanBarang"
            Case "itemperline"
                Return "spfm_view_ItemPerLine"
            Case "pg_pg1"
                Return "sppg_view_pegawai"
            Case "unitbagian"
                Return "sprs_view_unitbagian"
            Case "groupitem"
                Return "spfm_view_groupitem"
            Case "fikor1"
                Return "spfm_View_ItemByNoBuktiNoPage"
            Case "ri_rm1"
                Return "sprs_view_RekamMedis"
            Case "anginst"
                Return "sprs_view_AnggotaInstansi"
            Case Else
        End Select

    End Function
End Class
End Namespace
