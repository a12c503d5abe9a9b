Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports Xunit

''' <summary>
''' Code look-ups: a page's look-up variable names a /search dialog, the dialog opens
''' Web/searchresults2.aspx for its browse type, which lists the rows of that type's search procedure,
''' filters them by a field and a typed value, and hands the code of a row back (CloseWindow).
''' </summary>
Public Class LookupTests

    ''' <summary>
    ''' "L" plus four hex characters of a Guid, so these codes stay apart from the "T" codes of the
    ''' data-layer tests.
    ''' </summary>
    Private Shared Function UniqueCode() As String
        Return "L" & Guid.NewGuid().ToString("N").Substring(0, 4).ToUpperInvariant()
    End Function

    ''' <summary>A warehouse of its own, named "Gudang Cari &lt;code&gt;".</summary>
    Private Shared Function NewWarehouse() As String
        ' Each call adds its own warehouse, so tests share no rows. The name carries the code, so
        ' a filter on the name can narrow the list to exactly one warehouse.
        Dim code As String = UniqueCode()
        Using g As New gudang()
            g.KdGudang = code : g.NmGudang = "Gudang Cari " & code : g.Alamat = "" : g.Telepon = "" : g.AccGudang = ""
            g.AmmGudang = New SqlMoney(0D) : g.Discontinue = False
            Assert.True(g.Insert())
        End Using
        Return code
    End Function

    ''' <summary>The warehouse look-up of the master page opens the search of browse type fgd2.</summary>
    Private Shared Function OpenWarehouseSearch(ByVal searchValue As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        ' Opens the search page directly with the query the dialog would use. bt picks the browse
        ' type, fn the field, ctl the page control named in the query, and sv the value typed.
        page.Open("/Web/searchresults2.aspx?bt=fgd2&fn=kdGudang&ctl=txtKodeGudang&sv=" & searchValue)
        Return page
    End Function

    ''' <summary>The page as the browser shows it (attribute values decoded).</summary>
    Private Shared Function Shown(ByVal page As WebPage) As String
        ' HtmlDecode turns entities such as &#39; back into quotes, so the CloseWindow call can be
        ' matched as plain text.
        Return Net.WebUtility.HtmlDecode(page.Html)
    End Function

    Private Shared Sub Filter(ByVal page As WebPage, ByVal field As String, ByVal value As String)
        ' Posts as if the apply-filter link were clicked. __EVENTTARGET names the link,
        ' listFieldDlg chooses the column and txtFilterValueDlg carries the value.
        page.PostBack("__EVENTTARGET", "linkApplyFilterDlg", "__EVENTARGUMENT", "", "listFieldDlg", field, "txtFilterValueDlg", value)
    End Sub

    <Fact>
    Public Sub LookUpVariableLeadsThroughItsDialogToTheSearchOfItsBrowseType()
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/JSDLGGlobalVar.aspx")
        ' Checks the chain link by link: the global variable names the dialog page, the dialog
        ' opens the search of browse type fgd2, and the script function opens the variable's page
        ' with the control id.
        Assert.Contains("var urlbgudangall='/Web/search/s032.htm';", page.Html)
        page.Open("/Web/search/s032.htm")
        Assert.Contains("searchresults2.aspx?bt=fgd2", page.Html)
        page.Open("/Web/dravanix.js")
        Assert.Contains("function ShowDialogGudangAll(id) { NewWindow(urlbgudangall + '?ctl=' + id", page.Html)
    End Sub

    <Fact>
    Public Sub SearchListsTheRowsOfTheCodeTypedAndHandsThePickedCodeBack()
        Dim code As String = NewWarehouse()
        Dim page As WebPage = OpenWarehouseSearch(code)
        Assert.Contains("1 Record(s)", page.Html)
        ' The picked row hands back its code and name together as one array.
        Assert.Contains("CloseWindow(new Array('" & code & "', 'Gudang Cari " & code & "'))", Shown(page))
    End Sub

    <Fact>
    Public Sub TypedValueFiltersTheListByTheChosenField()
        Dim code As String = NewWarehouse()
        Dim other As String = NewWarehouse()
        Dim page As WebPage = OpenWarehouseSearch("")
        ' With no typed value, the field list still starts on kdGudang, the field given by fn.
        Assert.Contains("<option selected=""selected"" value=""kdGudang"">", page.Html)
        Assert.Contains("'" & other & "'", Shown(page))
        ' The lowercase "cari" against the stored "Cari" must still match. The name filter must
        ' leave one warehouse, though the unfiltered list held the other too.
        Filter(page, "nmGudang", "cari " & code)
        Assert.Contains("1 Record(s)", page.Html)
        Assert.Contains("'" & code & "'", Shown(page))
        Assert.DoesNotContain("'" & other & "'", Shown(page))
    End Sub

    <Fact>
    Public Sub SearchThatMatchesNothingShowsAnEmptyList()
        Dim page As WebPage = OpenWarehouseSearch("")
        Filter(page, "kdGudang", "no such code")
        ' A search that matches nothing still answers OK with a zero count, and no row offers a
        ' CloseWindow link.
        Assert.Equal(Net.HttpStatusCode.OK, page.Status)
        Assert.Contains("0 Record(s)", page.Html)
        Assert.DoesNotContain("CloseWindow(", page.Html)
    End Sub

    <Fact>
    Public Sub ValueWithAStarKeepsItsOwnPatternElseItMayStandAnywhere()
        Dim code As String = NewWarehouse()
        Dim page As WebPage = OpenWarehouseSearch("")
        ' With a star the value is its own pattern. "Cari <code>*" must start with "Cari", and
        ' every name here starts with "Gudang", so no row matches; "Gudang*<code>" does match.
        Filter(page, "nmGudang", "Cari " & code & "*")
        Assert.Contains("0 Record(s)", page.Html)
        Filter(page, "nmGudang", "Gudang*" & code)
        Assert.Contains("'" & code & "'", Shown(page))
    End Sub

    <Fact>
    Public Sub MemberLookUpKeepsToTheInstitutionGivenByThePage()
        Dim institution As String = UniqueCode()
        Dim other As String = UniqueCode()
        ' One member in each of two institutions. The page passes kdNI, and the list must show
        ' only the members of that institution.
        For Each kd As String In New String() {institution, other}
            Using a As New AnggotaInstansi()
                a.Norm = "RM" & kd : a.KdInstansi = kd : a.NoAnggotaInst = "A" & kd : a.NamaAnggota = "Anggota " & kd
                Assert.True(a.Insert())
            End Using
        Next
        Dim page As WebPage = WebPage.LogIn()
        page.Open("/Web/searchresults2.aspx?bt=anginst&fn=NoAnggotaInst&sv=&ctl=txtNoAnggotaInstansi&kdNI=" & institution)
        Assert.Contains("A" & institution, page.Html)
        Assert.DoesNotContain("A" & other, page.Html)
    End Sub
End Class
