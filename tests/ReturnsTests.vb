Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Prescription returns: an outpatient, inpatient and over-the-counter return copies two
''' lines of a sold prescription of the stand-in's data (RJ10-0001, RI10-0001, BB10-0001), is saved
''' and read back; a return of more than was sold and an unknown prescription are refused.
''' </summary>
Public Class ReturnsTests
    ''' <summary>
    ''' The three page paths below all sit under this folder. RJ and Bebas are opened from the main
    ''' menu; Picker is the inpatient registration list that leads to the inpatient return page.
    ''' </summary>
    Private Const Folder As String = "/Web/secure/transaksi/Pelayanan/ReturResep/"
    Private Const RJ As String = Folder & "ReturResepRJ/ReturResepRJ.aspx"
    Private Const Bebas As String = Folder & "ReturResep/returBebas.aspx"
    Private Const Picker As String = Folder & "ReturResepRI/returResepRiSelReg.aspx"

    ''' <summary>Logs in as admin and opens the page from the menu of Main.aspx.</summary>
    Private Shared Function OpenFromMenu(ByVal path As String) As WebPage
        Dim page As WebPage = WebPage.LogIn()
        ' The menu link must exist before the page is opened, so a page reachable only by a typed
        ' address fails here.
        Assert.Contains("href=""" & path & """", page.Html)
        page.Open(path)
        Return page
    End Function

    ''' <summary>The header fields as the page shows them, with the location and reasons chosen.</summary>
    Private Shared Function Header(ByVal page As WebPage, ByVal ParamArray more() As String) As String()
        Dim fields As New List(Of String)
        ' Each of the four text boxes is re-sent with the value the page currently shows, as
        ' name/value pairs in order. A postback built from this array therefore keeps the number,
        ' prescription, date and warehouse the server filled in.
        For Each name As String In New String() {"txtNoBukti", "txtNoResep", "txtTanggal", "txtKodeGudang"}
            fields.AddRange({name, page.Field(name)})
        Next
        ' The location and both reason lists always get the same choices. Callers add
        ' page-specific pairs, such as the inpatient page's ddlLokPemb, through more, which goes
        ' after these.
        fields.AddRange({"ddlLokasi", "L01", "ddlAlsRetur", "00", "ddlJenisRetur", "00"})
        fields.AddRange(more)
        Return fields.ToArray()
    End Function

    ''' <summary>Picks the prescription, copies its (first) two lines of the copy grid with the quantities
    ''' given and saves the return; returns its number.</summary>
    Private Shared Function CopyAndSave(ByVal page As WebPage, ByVal noResep As String, ByVal qty1 As String, ByVal qty2 As String, ByVal ParamArray more() As String) As String
        ' The change event on the prescription number runs first, so the page loads that
        ' prescription before the copy button is pressed.
        page.PostBack("__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        page.PostBack(Header(page, more).Concat({"btnSalinRetur", "Salin Resep"}).ToArray())
        ' Each match is a copy-grid row whose label equals noResep. Group 1 is the row's
        ' naming-container id (ctl plus digits), which forms the posted names of that row's
        ' checkbox and quantity box. Fewer than two matches makes rows(1) throw, so the
        ' prescription must show at least two lines in the grid.
        Dim rows As MatchCollection = Regex.Matches(page.Html, "gridSalinRetur_(ctl\d+)__lblNoResep_\d+"">" & noResep & "<")
        ' Only the first two matched rows are ticked and given quantities. The save button pair in
        ' the same post makes the server save the return with those lines.
        page.PostBack("btnSaveRetur", "Simpan Retur", "gridSalinRetur$" & rows(0).Groups(1).Value & "$_chkPesan", "on", "gridSalinRetur$" & rows(0).Groups(1).Value & "$txtQtyRetur", qty1,
                      "gridSalinRetur$" & rows(1).Groups(1).Value & "$_chkPesan", "on", "gridSalinRetur$" & rows(1).Groups(1).Value & "$txtQtyRetur", qty2)
        Assert.Equal(Net.HttpStatusCode.OK, page.Status)
        ' The number is read after saving, so it is the one the server assigned to the return.
        Return page.Field("txtNoBukti")
    End Function

    ''' <summary>Opens the saved return by its number on a fresh page and checks its lines and total.</summary>
    Private Shared Sub AssertReadBack(ByVal path As String, ByVal noBukti As String, ByVal total As String)
        ' A fresh login and page make the check see what was stored, not state left on the saving
        ' page.
        Dim page As WebPage = OpenFromMenu(path)
        page.PostBack("__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        Assert.Contains(">OBT10A<", page.Html)
        Assert.Contains(">OBT10B<", page.Html)
        ' At least one line must show a unit quantity of 3; the read-back callers save 3 for the
        ' first line.
        Assert.Matches("_lblQtySatuan[^>]*>3<", page.Html)
        Assert.Equal(total, page.Field("lblTotal"))
    End Sub

    ''' <summary>Posts the return from the toolbar, reads it back posted, unposts it and reads it back
    ''' unposted.</summary>
    Private Shared Sub PostAndUnpost(ByVal page As WebPage, ByVal noBukti As String, ByVal ParamArray more() As String)
        ' Approval is raised as the toolbar link's event with the header re-sent. Reopening by
        ' number then shows the stored posting state rather than the page's own.
        page.PostBack(Header(page, more).Concat({"__EVENTTARGET", "CSSToolbar$lbtnApprove"}).ToArray())
        page.PostBack("__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        Assert.Matches("name=""chkPosting""[^>]*checked=""checked""", page.Html)
        ' A page reloaded as posted offers the unposting button. After unposting and reloading,
        ' the button's absence is what marks the return as unposted.
        page.PostBack(Header(page, more).Concat({"btnUnposting", "Unposting"}).ToArray())
        page.PostBack("__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        Assert.DoesNotContain("btnUnposting", page.Html)
    End Sub

    ''' <summary>Opens the over-the-counter return from the menu, returns one of each of the two lines of
    ''' the sale noResep and posts the return (for SalesOtcTests).</summary>
    Friend Shared Sub PostOverTheCounterReturn(ByVal noResep As String)
        Dim page As WebPage = OpenFromMenu(Bebas)
        CopyAndSave(page, noResep, "1", "1")
        ' This only approves and does not read back, since the caller checks the effect on its own
        ' sale.
        page.PostBack(Header(page).Concat({"__EVENTTARGET", "CSSToolbar$lbtnApprove"}).ToArray())
    End Sub

    ''' <summary>Opens the first line of the return for editing and saves it with the quantity given.</summary>
    Private Shared Sub EditFirstLine(ByVal page As WebPage, ByVal qty As String, ByVal ParamArray more() As String)
        Dim shown() As String = Header(page, more)
        ' ctl01 is the first row of the return grid, so this edit link opens that line in the
        ' add-row panel.
        page.PostBack(shown.Concat({"__EVENTTARGET", "gridReturResep$ctl01$_lbtnEdit"}).ToArray())
        Dim line As New List(Of String)(shown)
        ' The panel's fields are copied with the values the edit page shows, so only the quantity
        ' changes when the line is saved again.
        For Each name As String In New String() {"txtCounter", "AddNewRow_Satuan", "AddNewRow_TglExpired", "AddNewRow_txtHarga", "AddNewRow_txtSelisih",
                                                 "AddNewRow_txtEmbalaceR", "AddNewRow_txtEmbalaceO", "AddNewRow_txtDiskon"}
            line.AddRange({name, page.Field(name)})
        Next
        line.AddRange({"AddNewRow_txtJumlahObat", qty, "btnAddNewRow", "Simpan Baris"})
        page.PostBack(line.ToArray())
    End Sub

    <Fact>
    Public Sub InpatientPickerSortsItsListAfterANewLogIn()
        Dim page As WebPage = OpenFromMenu(Picker)
        ' A second login gets a new session. Taking over the first page's address and HTML makes
        ' the next postback arrive in a session that never loaded the picker itself.
        Dim again As WebPage = WebPage.LogIn()
        again.Url = page.Url : again.Html = page.Html
        ' The postback targets a grid control of the copied form. The check is that the list still
        ' comes back with the seeded registration's link.
        again.Submit("__EVENTTARGET", "gridPasienRI$ctl00$ctl00")
        Assert.Equal(Net.HttpStatusCode.OK, again.Status)
        Assert.Contains("openreturResepRI(&#39;RI10-REG01&#39;)", again.Html)
    End Sub

    Private Shared Function OpenInpatientReturnFromThePicker() As WebPage
        Dim page As WebPage = OpenFromMenu(Picker)
        ' The picker opens the return page through a script. The address is rebuilt here from the
        ' script's url variable and the registration in the row's openreturResepRI call, as a
        ' browser would do it.
        Dim url As String = Regex.Match(page.Html, "var url = '([^']*)'").Groups(1).Value
        Dim noReg As String = Regex.Match(page.Html, "openreturResepRI\(&#39;(RI10-REG01)&#39;\)").Groups(1).Value
        page.Open(url & noReg)
        Assert.Equal("RI10-REG01", page.Field("txtNoReg"))
        Assert.Contains("lblNamaKelas"">Kelas 1</span> / <span id=""PatientBanner_lblNamaKelasCharge"">Kelas 1<", page.Html)
        Return page
    End Function

    <Fact>
    Public Sub OutpatientReturnCopiesTwoLinesOfThePrescription()
        Dim noBukti As String = CopyAndSave(OpenFromMenu(RJ), "RJ10-0001", "3", "2")
        ' Each return kind is expected to number its returns with its own prefix: 707 here, 708
        ' for inpatient and 705 over the counter.
        Assert.StartsWith("707", noBukti)
        AssertReadBack(RJ, noBukti, "12,500.00")
    End Sub

    <Fact>
    Public Sub OutpatientReturnIsPostedAndUnposted()
        Dim page As WebPage = OpenFromMenu(RJ)
        ' Quantities of 1 and 1 keep the return within what was sold, so the save succeeds before
        ' posting.
        PostAndUnpost(page, CopyAndSave(page, "RJ10-0001", "1", "1"))
    End Sub

    <Fact>
    Public Sub OutpatientReturnOfMoreThanWasSoldIsRefused()
        Dim page As WebPage = OpenFromMenu(RJ)
        CopyAndSave(page, "RJ10-0001", "1", "1")
        ' One more than the 10 sold on the first line (11) must be refused, and the message quotes
        ' the 10. The inpatient and over-the-counter tests do the same with 9 over 8 and 7 over 6.
        EditFirstLine(page, "11")
        Assert.Contains("Jumlah Retur melebihi jumlah penjualan (10) !", page.Html)
    End Sub

    <Fact>
    Public Sub ReturnOfAnUnknownPrescriptionIsRefused()
        Dim page As WebPage = OpenFromMenu(RJ)
        ' The unknown number and the warehouse change are posted as separate events. The copy then
        ' finds no rows, so saving with nothing ticked must give the refusal.
        page.PostBack("__EVENTTARGET", "txtNoResep", "txtNoResep", "XX10-9999")
        page.PostBack("__EVENTTARGET", "txtKodeGudang", "txtNoResep", "XX10-9999", "txtKodeGudang", "G01")
        page.PostBack(Header(page).Concat({"btnSalinRetur", "Salin Resep"}).ToArray())
        page.PostBack("btnSaveRetur", "Simpan Retur")
        Assert.Contains("Anda belum memilih Resep yang akan diretur !", page.Html)
    End Sub

    <Fact>
    Public Sub InpatientReturnIsPickedByRegistrationAndCopiesTwoLines()
        ' ddlLokPemb is sent with every header post on the inpatient page. This return takes 2 and
        ' 1 of the two lines.
        Dim noBukti As String = CopyAndSave(OpenInpatientReturnFromThePicker(), "RI10-0001", "2", "1", "ddlLokPemb", "0")
        Assert.StartsWith("708", noBukti)
        Dim page As WebPage = OpenInpatientReturnFromThePicker()
        page.PostBack("__EVENTTARGET", "txtNoBukti", "txtNoBukti", noBukti)
        Assert.Contains(">RI10-0001<", page.Html)
        Assert.Equal("7,000.00", page.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub InpatientReturnIsPostedAndUnposted()
        ' A new sale of one each of two items is posted first, so this return works on a
        ' prescription no other test has returned against.
        Dim sale As WebPage = SalesRiTests.Sale("RI10-REG01", "CFT0000801", "1", "OMZ0000802", "1")
        sale.Submit("__EVENTTARGET", "CSSToolbar$lbtnApprove")
        Dim noResep As String = sale.Field("txtNoResep")
        Dim page As WebPage = OpenInpatientReturnFromThePicker()
        Dim noBukti As String = CopyAndSave(page, noResep, "1", "1", "ddlLokPemb", "0")
        ' Both saved lines carry the new prescription number in their receipt-label column, so
        ' exactly two matches are expected.
        Assert.Equal(2, Regex.Matches(page.Html, "_lblBuktiRsp[^>]*>" & noResep & "<").Count)
        PostAndUnpost(page, noBukti, "ddlLokPemb", "0")
    End Sub

    <Fact>
    Public Sub InpatientReturnOfMoreThanWasSoldIsRefused()
        Dim page As WebPage = OpenInpatientReturnFromThePicker()
        CopyAndSave(page, "RI10-0001", "1", "1", "ddlLokPemb", "0")
        EditFirstLine(page, "9", "ddlLokPemb", "0")
        Assert.Contains("Jumlah Retur melebihi jumlah penjualan (8) !", page.Html)
    End Sub

    <Fact>
    Public Sub OverTheCounterReturnCopiesTwoLinesOfTheSale()
        Dim noBukti As String = CopyAndSave(OpenFromMenu(Bebas), "BB10-0001", "3", "2")
        Assert.StartsWith("705", noBukti)
        AssertReadBack(Bebas, noBukti, "12,500.00")
    End Sub

    <Fact>
    Public Sub OverTheCounterReturnIsPostedAndUnposted()
        Dim page As WebPage = OpenFromMenu(Bebas)
        PostAndUnpost(page, CopyAndSave(page, "BB10-0001", "1", "1"))
    End Sub

    <Fact>
    Public Sub OverTheCounterReturnTakesANewLineFromTheLinePanel()
        ReturnTakesANewLineFromTheLinePanel(Bebas, "BB10-0001")
    End Sub

    <Fact>
    Public Sub OutpatientReturnTakesANewLineFromTheLinePanel()
        ReturnTakesANewLineFromTheLinePanel(RJ, "RJ10-0001")
    End Sub

    ''' <summary>A line entered in the emptied line panel (Tambah), which has no counter, is added.</summary>
    Private Shared Sub ReturnTakesANewLineFromTheLinePanel(ByVal path As String, ByVal noResep As String)
        Dim page As WebPage = OpenFromMenu(path)
        page.PostBack("__EVENTTARGET", "txtNoResep", "txtNoResep", noResep)
        ' The add-row link's control id depends on the grid's rows, so it is found in the page
        ' rather than written out.
        page.PostBack(Header(page).Concat({"__EVENTTARGET", Regex.Match(page.Html, "gridReturResep\$ctl\d+\$_lbtnAddNewRow").Value}).ToArray())
        ' Here the panel has no counter field, unlike the edit path. The line is 2 of OBT10A at
        ' 1,000 with every extra at 0, so the read-back total is 2 × 1,000 = 2,000.00.
        page.PostBack(Header(page).Concat({"AddNewRow_txtKodeBarang", "OBT10A", "AddNewRow_txtJumlahObat", "2", "AddNewRow_txtHarga", "1000", "AddNewRow_txtSelisih", "0",
                                           "AddNewRow_txtEmbalaceR", "0", "AddNewRow_txtEmbalaceO", "0", "AddNewRow_txtDiskon", "0", "btnAddNewRow", "Simpan Baris"}).ToArray())
        Dim again As WebPage = OpenFromMenu(path)
        ' The number comes from the page that saved the line, while the check runs on a separate
        ' fresh page.
        again.PostBack("__EVENTTARGET", "txtNoBukti", "txtNoBukti", page.Field("txtNoBukti"))
        Assert.Contains(">OBT10A<", again.Html)
        Assert.Equal("2,000.00", again.Field("lblTotal"))
    End Sub

    <Fact>
    Public Sub OverTheCounterReturnOfMoreThanWasSoldIsRefused()
        Dim page As WebPage = OpenFromMenu(Bebas)
        CopyAndSave(page, "BB10-0001", "1", "1")
        EditFirstLine(page, "7")
        Assert.Contains("Jumlah Retur melebihi jumlah penjualan (6) !", page.Html)
    End Sub
End Class
