Imports System.Web
Imports System.Web.UI
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports eWorld.UI
Imports DRAVANIX.BussinessRules
Imports System.Text
Imports DRAVANIX.Common

Namespace Web
''' <summary>
''' Shared helpers for the web pages: constant keys, formats and confirmation texts; date parsing
''' and checking; rounding and fixed-width text layout; stock, expiry, location, payment and
''' closing-period checks that signal refusal by throwing an exception with a user-facing message;
''' filling DropDownLists from business-rule lookups; and building the menu HTML and client script
''' strings that pages register. Most helpers create a business-rule object, set its key properties,
''' call a select method and only then read the record's properties, so that order must be kept.
''' Setting values come from GetSettingParameter on every call. The list fillers rebuild the target
''' list, and SelectListItem is the shared way to pick a value afterwards.
''' </summary>
Public NotInheritable Class CommonFunction
    ''' <summary>
    ''' These two keys end without a colon, unlike the prefixes that follow.
    ''' </summary>
    Public Const Key_CacheLoggedOnUser As String = "CacheLoggedOnUser"
    Public Const Key_CacheErrorMessage As String = "ErrorMessage"

    ''' <summary>
    ''' Each KEY_CACHE prefix ends in a colon so a caller can append an identifier to form a
    ''' distinct key; the values must stay unique across the set, or two kinds of data would share
    ''' entries.
    ''' </summary>
    Public Const KEY_CACHEDATAHUBUNGANPB As String = "Cache:DataHubunganPB:"
    Public Const KEY_CACHEDATAHUBUNGANPJ As String = "Cache:DataHubunganPJ:"
    Public Const KEY_CACHEDATAJENISKUNJUNGAN As String = "Cache:DataJenisKunjungan:"
    Public Const KEY_CACHEDATATIPECHARGE As String = "Cache:DataTipeCharge:"
    Public Const KEY_CACHEDATAMEDIS As String = "Cache:DataMedis:"
    Public Const KEY_CACHEDATAINSTANSI As String = "Cache:DataInstansi:"
    Public Const KEY_CACHEDATAPOLIKLINIK As String = "Cache:DataPoliklinik:"
    Public Const KEY_CACHEDATAKODEPOS As String = "Cache:DataKodePos:"
    Public Const KEY_CACHEDATASMF As String = "Cache:DataSMF:"
    Public Const KEY_CACHEDATADTD As String = "Cache:DataDTD:"
    Public Const KEY_CACHEDATADIAGNOSA As String = "Cache:DataDiagnosa:"

    Public Const KEY_CACHEDATABANK As String = "Cache:DataBank:"
    Public Const KEY_CACHEDATAMEMBER As String = "Cache:DataMember:"
    Public Const KEY_CACHEDATAPASIEN As String = "Cache:DataPasien:"
    Public Const KEY_CACHEDATATARIF As String = "Cache:DataTarif:"
    Public Const KEY_CACHEDATASTDFIELD As String = "Cache:DataStdField:"
    ''' <summary>
    ''' The KET_ spelling is part of the public name, so renaming it breaks every caller that refers
    ''' to it.
    ''' </summary>
    Public Const KET_CACHEDATAJADWALPRAKTEKDOKTER As String = "Cache:DataJadwalPraktekDokter:"
    Public Const KEY_CACHEDATATRANSAKSI As String = "Cache:DataTransaksi:"
    Public Const KEY_CACHEDATAREGISTRASI As String = "Cache:DataRegistrasi:"
    Public Const KEY_CACHEDATAAPPOINTMENT As String = "Cache:DataAppointment:"
    Public Const KEY_CACHEDATAPEMBAYARAN As String = "Cache:DataPembayaran:"
    Public Const KEY_CACHEDATAUSERACCOUNTS As String = "Cache:DataUserAccounts:"
    Public Const KEY_CACHEDATASEARCH As String = "Cache:DataSearchData:"
    Public Const KEY_CACHEDATAMATRIXLAYANPOLI As String = "Cache:DataMatrixLayanPoli:"
    Public Const KEY_CACHEDATAMATRIXCOVERAGE As String = "Cache:DataMatrixCoverage:"
    Public Const KEY_CACHEDATAPAKETCOVERAGE As String = "Cache:DataPaketCoverage:"

    Public Const KEY_CACHEUSER As String = "Cache:LoggedOnUser:"
    Public Const KEY_CACHEBROWSE_KEYFIELD As String = "Cache:BrowseKeyField:"
    Public Const KEY_CACHEBROWSE_DESCFIELD As String = "Cache:BrowseDescField:"
    Public Const KEY_CACHEBROWSE_USERTYPE As String = "Cache:BrowseUserType:"
    Public Const KEY_CACHEBROWSE_ISOK As String = "Cache:BrowseIsOK:"
    Public Const KEY_CACHEBROWSE_CTRLID As String = "Cache:BrowseCtrlID:"
    Public Const KEY_CACHEBROWSE_SEARCHRESULT As String = "Cache:BrowseSearchResult:"
    Public Const KEY_CACHEBROWSE_SEARCHRESULT2 As String = "Cache:BrowseSearchResult2:"
    Public Const KEY_CACHEFORM_NOAPP As String = "Cache:Form:App:Noapp:"
    Public Const KEY_CACHEFORM_NAME As String = "Cache:Form:Name:"
    Public Const CACHE_FORMNAME_PASIEN As String = "pasien"
    Public Const CACHE_FORMNAME_APP As String = "appointment"

    ''' <summary>
    ''' These four strings are the CommandName values CurrentRowPos switches on; a command whose
    ''' name differs in spelling matches no case there and yields 0.
    ''' </summary>
    Public Const rowPositionFirst As String = "First"
    Public Const rowPositionPrevious As String = "Previous"
    Public Const rowPositionNext As String = "Next"
    Public Const rowPositionLast As String = "Last"
    ''' <summary>
    ''' The remaining command names are not interpreted anywhere in this class; they give pages and
    ''' handlers one shared literal to compare against.
    ''' </summary>
    Public Const rowOpenCommand As String = "Open"
    Public Const rowSaveCommand As String = "Save"
    Public Const rowDeleteCommand As String = "Delete"
    Public Const rowVoidCommand As String = "Void"
    Public Const rowNewCommand As String = "New"
    Public Const rowRefreshCommand As String = "Refresh"
    Public Const rowPrintCommand As String = "Print"

    ''' <summary>
    ''' CDate, CekDate and CekClosingDate use this layout, and the generated age script writes and
    ''' parses the same day-month-year text. CDate and CekDate read it through fixed Substring
    ''' offsets 0, 3 and 6, so changing the layout here breaks them.
    ''' </summary>
    Public Const FORMAT_DATE As String = "dd-MM-yyyy"
    ''' <summary>
    ''' Thousands separators with two decimals: 1234.5 renders as 1,234.50 under a culture that uses
    ''' comma grouping and a period for decimals.
    ''' </summary>
    Public Const FORMAT_CURRENCY As String = "#,##0.00"
    ''' <summary>
    ''' HH is the 24-hour clock, so an afternoon time keeps its hour of 14 rather than becoming 02.
    ''' </summary>
    Public Const FORMAT_TIME As String = "HH:mm"

    ''' <summary>
    ''' The text contains HTML line-break tags, so it suits a target that renders HTML, not a
    ''' JavaScript alert.
    ''' </summary>
    Public Const MSG_ACCESS_DENIED As String = "ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator."

    ''' <summary>
    ''' Each MSG_CONFIRM value is a complete client-side statement for an onclick-style attribute:
    ''' confirm returns false on Cancel, and the leading return then cancels the click, so no
    ''' postback starts.
    ''' </summary>
    Public Const MSG_CONFIRM_DELETE As String = "return confirm('Data akan dihapus. Apakah Anda yakin?');"
    Public Const MSG_CONFIRM_VOID As String = "return confirm('Transaksi akan di-Void. Apakah Anda yakin?');"
    Public Const MSG_CONFIRM_SAVE As String = "return confirm('Data akan disimpan. Apakah Anda yakin?');"

    ''' <summary>
    ''' These MSG_ texts are bare sentences with no confirm wrapper; a caller must wrap them, and
    ''' escape any quotes later edits add, before placing them in script.
    ''' </summary>
    Public Const MSG_NEW As String = "Anda memilih untuk melakukan pengisian data baru. Data yang belum disimpan akan terhapus. Apakah Anda yakin?"
    Public Const MSG_SAVE As String = "Anda memilih untuk menyimpan data ini. Apakah Anda yakin?"
    Public Const MSG_DELETE As String = "Anda memilih untuk menghapus data ini. Apakah Anda yakin?"
    Public Const MSG_APPROVE As String = "Anda memilih untuk approval data ini. Apakah Anda yakin?"
    Public Const MSG_VOID As String = "Anda memilih untuk membatalkan data ini. Apakah Anda yakin?"
    Public Const MSG_PRINT As String = "Anda memilih untuk mencetak data ini. Apakah Anda yakin?"
    Public Const MSG_REFRESH As String = "Anda memilih untuk refresh halaman ini. Apakah Anda yakin?"

    ''' <summary>
    ''' JSOpenSearchListWindWithParam puts EqualSL between a parameter name and its value and
    ''' QuoteSL on both sides of the value, so the param text carries no literal equals sign or
    ''' quote of its own.
    ''' </summary>
    Public Const EqualSL As String = "[equ]"
    Public Const QuoteSL As String = "[quo]"

    ' dengan menangani bug EditCommandColumn telah di update pada versi .NET Framework 1.1
    ' menggunakan data dari tag <asp:button> pada UpdateColumnTemplate
#Region " SetUpdateCommandCausesValidation "
    ''' <summary>
    ''' Returns the UpdateText of the first column whose runtime type name is exactly
    ''' EditCommandColumn; a subclass has another type name and is skipped. A grid without such a
    ''' column returns Nothing, so SetUpdateCommandCausesValidation then changes no button.
    ''' </summary>
    Private Shared Function GetUpdateColumnText(ByVal grd As DataGrid) As String
        Dim updateText As String
        For Each column As DataGridColumn In grd.Columns
            If column.GetType().Name.Equals("EditCommandColumn") Then
                Dim editColumn As EditCommandColumn = CType(column, EditCommandColumn)
                updateText = editColumn.UpdateText
                Exit For
            End If
        Next
        Return updateText
    End Function
#End Region

    ''' <summary>
    ''' Reads the mask from setting format_jam under application id RS_, not the configured AppId
    ''' the other helpers use, and applies it on every call; Trim keeps stray spaces out of the
    ''' mask.
    ''' </summary>
    Public Shared Sub FormatJam(ByVal TextBox As eWorld.UI.MaskedTextBox)
        Dim fmtjam As String = DRAVANIX.Common.Methods.GetSettingParameter("format_jam", "RS_").Trim
        TextBox.Mask = fmtjam
    End Sub

    ''' <summary>
    ''' Returns, without registering, a StringBuilder with a VBScript block and a JavaScript block
    ''' whose element ids are fixed from each control's ClientID, so it must run once the controls
    ''' sit in their final naming container. UpdateUmur fills the three age boxes from a picked
    ''' date, UpdateUmur2 fills the birth date from typed age parts, calChange recomputes age from
    ''' the date box, and calAge forwards a calendar's date to UpdateUmur.
    ''' </summary>
    Shared Function InsertScriptHitungUmur(ByVal calTglLahir As calendarModule2, ByVal txtUmurTahun As TextBox, ByVal txtUmurBulan As TextBox, ByVal txtUmurHari As TextBox) As StringBuilder
        Dim sbScriptBlockVB As New StringBuilder
        Dim sDef As New StringBuilder
        With sbScriptBlockVB
            .Append("<SCRIPT LANGUAGE=vbscript>" & Environment.NewLine)
            .Append("<!--" & Environment.NewLine)
            ' fungsi update umur
            .Append("function UpdateUmur(y,m,d)" & Environment.NewLine)
            .Append("dim dtToday, dtBirthDay" & Environment.NewLine)
            .Append("dim intAgeInMonths, intAgeInYears, intAgeInDays" & Environment.NewLine)

            .Append("dtToday = Now" & Environment.NewLine)
            .Append("dtBirthDay = DateSerial(y,m,d)" & Environment.NewLine)

            ' Age starts as plain field differences between today and the birth date; the two
            ' blocks below then apply borrows.
            .Append("intAgeInYears = Year(dtToday)-year(dtBirthDay)" & Environment.NewLine)
            .Append("intAgeInMonths = Month(dtToday)-month(dtBirthDay)" & Environment.NewLine)
            .Append("intAgeInDays = day(dtToday)-day(dtBirthDay)" & Environment.NewLine)

            ' dtToday minus day(dtToday) lands on the last day of the previous month, so its day
            ' number is that month's length. For today on day 5, birth on day 20 and a 30-day
            ' previous month, days become -15 + 30 = 15 and one month is borrowed.
            .Append("if (intAgeInDays<0) then" & Environment.NewLine)
            .Append("intAgeInDays = intAgeInDays+day(dtToday-day(dtToday))" & Environment.NewLine)
            .Append("intAgeInMonths = intAgeInMonths-1" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            ' For today in month 3 and birth in month 7 the difference is -4, which becomes 8
            ' months with one year taken from the year count.
            .Append("if (intAgeInMonths<0) then" & Environment.NewLine)
            .Append("intAgeInMonths = intAgeInMonths+12" & Environment.NewLine)
            .Append("intAgeInYears = intAgeInYears-1" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)


            .Append("document.getElementById(""" & txtUmurTahun.ClientID & """).value=cstr(intAgeInYears)" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurBulan.ClientID & """).value=cstr(intAgeInMonths)" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurHari.ClientID & """).value=cstr(intAgeInDays)" & Environment.NewLine)

            .Append("end function" & Environment.NewLine)

            ' UpdateUmur2 works in reverse, from typed years, months and days to a birth date.
            ' With On Error Resume Next a failing statement is skipped, and a non-numeric box
            ' leaves its part Empty, which VBScript arithmetic treats as 0.
            .Append("sub UpdateUmur2" & Environment.NewLine)
            .Append("On Error Resume Next" & Environment.NewLine)
            .Append("Dim intAgeInMonths, intAgeInYears, intAgeInDays" & Environment.NewLine)
            .Append("if IsNumeric(document.getElementById(""" & txtUmurTahun.ClientID & """).value) then" & Environment.NewLine)
            .Append("intAgeInYears = cint(document.getElementById(""" & txtUmurTahun.ClientID & """).value)" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            .Append("if IsNumeric(document.getElementById(""" & txtUmurBulan.ClientID & """).value) then" & Environment.NewLine)
            .Append("intAgeInMonths = CInt(document.getElementById(""" & txtUmurBulan.ClientID & """).value)" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            .Append("if IsNumeric(document.getElementById(""" & txtUmurHari.ClientID & """).value) then" & Environment.NewLine)
            .Append("intAgeInDays = cint(document.getElementById(""" & txtUmurHari.ClientID & """).value)" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            ' Out-of-range parts are replaced and written back before the date is built: days
            ' above 31 and months above 11 become 1, and years above 120 become 17.
            .Append("if intAgeInDays>31 then " & Environment.NewLine)
            .Append("intAgeInDays=1" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurHari.ClientID & """).value=cstr(intAgeInDays)" & Environment.NewLine)
            .Append("End If " & Environment.NewLine)

            .Append("if intAgeInMonths>11 then " & Environment.NewLine)
            .Append("intAgeInMonths=1" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurBulan.ClientID & """).value=cstr(intAgeInMonths)" & Environment.NewLine)
            .Append("End If " & Environment.NewLine)

            .Append("if intAgeInYears>120 then " & Environment.NewLine)
            .Append("intAgeInYears=17" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurTahun.ClientID & """).value=cstr(intAgeInYears)" & Environment.NewLine)
            .Append("End If " & Environment.NewLine)

            ' After that clamp only a negative year typed by the user fails this test, and then
            ' the birth date box is left unchanged.
            .Append("If intAgeInYears >= 0 And intAgeInYears <= 120 Then" & Environment.NewLine)
            .Append("Dim dtTglLahir" & Environment.NewLine)
            .Append("Dim iYear, iMonth, iDay " & Environment.NewLine)
            .Append("dim selDay, selMonth, selYear" & Environment.NewLine)
            .Append("dim fDate" & Environment.NewLine)
            ' Subtracts years, then months, then days from Now. For 2 years, 3 months and 10 days
            ' the date moves back in that order, and DateAdd's month-end clamping can shift the
            ' day when an intermediate month is shorter.
            .Append("dtTglLahir = DateAdd(""d"", -intAgeInDays, DateAdd(""m"", -intAgeInMonths, DateAdd(""yyyy"", -intAgeInYears, Now)))" & Environment.NewLine)
            .Append("iYear = Year(dtTglLahir)" & Environment.NewLine)
            .Append("iMonth = Month(dtTglLahir)" & Environment.NewLine)
            .Append("iDay = Day(dtTglLahir)" & Environment.NewLine)

            ' Day and month are zero-padded to two characters, so the text matches dd-MM-yyyy, the
            ' layout calChange and the server's CDate read back by position.
            .Append("if len(iday)=1  then" & Environment.NewLine)
            .Append("fdate=""0""+cstr(iday)+""-""" & Environment.NewLine)
            .Append("else" & Environment.NewLine)
            .Append("fdate=cstr(iday)+""-""" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)
            .Append("if len(iMonth)=1 then" & Environment.NewLine)
            .Append("fdate=fdate+""0""+cstr(iMonth)+""-""" & Environment.NewLine)
            .Append("else " & Environment.NewLine)
            .Append("fdate=fdate+cstr(iMonth)+""-""" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)
            .Append("fdate=fdate+cstr(iYear)" & Environment.NewLine)
            ' The calendar is reached through its child control txtPopUpCal; if FindControl
            ' returns Nothing, reading ClientID throws here on the server while the script is
            ' being built.
            .Append("document.getElementById(""" & calTglLahir.FindControl("txtPopUpCal").ClientID & """).value=fdate" & Environment.NewLine)
            .Append("End If" & Environment.NewLine)

            .Append("end sub" & Environment.NewLine)
            ' fungsi update umur
            .Append("function calChange()" & Environment.NewLine)
            .Append("dim dtToday, dtBirthDay, strDate" & Environment.NewLine)
            .Append("dim intAgeInMonths, intAgeInYears, intAgeInDays" & Environment.NewLine)

            .Append("strDate=document.getElementById(""" & calTglLahir.FindControl("txtPopUpCal").ClientID & """).value" & Environment.NewLine)

            .Append("dtToday = Now" & Environment.NewLine)
            .Append("dtBirthDay = DateSerial(Right(strDate,4),right(left(strDate,5),2),Left(strDate,2))" & Environment.NewLine)
            .Append("intAgeInYears = Year(dtToday)-year(dtBirthDay)" & Environment.NewLine)
            .Append("intAgeInMonths = Month(dtToday)-month(dtBirthDay)" & Environment.NewLine)
            .Append("intAgeInDays = day(dtToday)-day(dtBirthDay)" & Environment.NewLine)

            .Append("if (intAgeInDays<0) then" & Environment.NewLine)
            ' Same borrow rule as in UpdateUmur, using the previous month's length taken from
            ' today.
            .Append("intAgeInDays = intAgeInDays+day(dtToday-day(dtToday))" & Environment.NewLine)
            .Append("intAgeInMonths = intAgeInMonths-1" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            .Append("if (intAgeInMonths<0) then" & Environment.NewLine)
            .Append("intAgeInMonths = intAgeInMonths+12" & Environment.NewLine)
            .Append("intAgeInYears = intAgeInYears-1" & Environment.NewLine)
            .Append("end if" & Environment.NewLine)

            .Append("document.getElementById(""" & txtUmurTahun.ClientID & """).value=cstr(intAgeInYears)" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurBulan.ClientID & """).value=cstr(intAgeInMonths)" & Environment.NewLine)
            .Append("document.getElementById(""" & txtUmurHari.ClientID & """).value=cstr(intAgeInDays)" & Environment.NewLine)

            .Append("end function" & Environment.NewLine)
            .Append("//-->" & Environment.NewLine)
            .Append("</SCRIPT>" & Environment.NewLine)

        End With
        With sbScriptBlockVB
            ' calAge expects an argument whose date property holds a JavaScript Date.
            .Append("<script type=""text/javascript"">" & Environment.NewLine)
            .Append("function calAge(cal) {" & Environment.NewLine)
            ' getMonth is zero-based, hence the +1 before UpdateUmur receives it.
            .Append("VBScript:UpdateUmur(cal.date.getFullYear(),cal.date.getMonth()+1,cal.date.getDate());" & Environment.NewLine)
            .Append("}" & Environment.NewLine)
            .Append("</script>" & Environment.NewLine)
        End With

        Return sbScriptBlockVB

    End Function
#Region " CurrentRowPos "
    ''' <summary>
    ''' Moves a 1-based row cursor and wraps at both ends: with MaxRow 5, Previous from 1 gives 5,
    ''' Next from 5 gives 1, First gives 1 and Last gives 5. When MaxRow is 0 or less each known
    ''' command gives -1, and an unknown CommandName leaves the Integer result at its default 0.
    ''' RowPosition is not range-checked, so a value outside 1 to MaxRow just moves by one.
    ''' </summary>
    Public Shared Function CurrentRowPos(ByVal RowPosition As Integer, ByVal MaxRow As Integer, ByVal CommandName As String) As Integer
        Select Case CommandName
            Case rowPositionFirst
                If MaxRow > 0 Then CurrentRowPos = 1 Else CurrentRowPos = -1
            Case rowPositionPrevious
                If MaxRow > 0 Then
                    If RowPosition = 1 Then
                        CurrentRowPos = MaxRow
                    Else
                        CurrentRowPos = RowPosition - 1
                    End If
                Else
                    CurrentRowPos = -1
                End If
            Case rowPositionNext
                If MaxRow > 0 Then
                    If RowPosition = MaxRow Then
                        CurrentRowPos = 1
                    Else
                        CurrentRowPos = RowPosition + 1
                    End If
                Else
                    CurrentRowPos = -1
                End If
            Case rowPositionLast
                If MaxRow > 0 Then CurrentRowPos = MaxRow Else CurrentRowPos = -1
        End Select
    End Function

#End Region

#Region "datetime formating"
    ''' <summary>
    ''' Parses only the two listed layouts, by fixed character offsets. Any exception from short
    ''' text or non-digits returns the current time, and any other format string matches no case and
    ''' returns the default DateTime. DateSerial rolls out-of-range parts over, so day 31 with month
    ''' 2 becomes a day in March, not an error.
    ''' </summary>
    Public Shared Function [CDate](ByVal [Date] As String, Optional ByVal format As String = "dd-MM-yyyy") As DateTime
        Try
            Select Case format
                Case FORMAT_DATE
                    [CDate] = DateSerial(Convert.ToInt32([Date].Substring(6, 4)), Convert.ToInt32([Date].Substring(3, 2)), Convert.ToInt32([Date].Substring(0, 2)))
                    Exit Function
                ' This branch reads the yyyyMMdd text that DStr writes.
                Case "yyyyMMdd"
                    [CDate] = DateSerial(Convert.ToInt32([Date].Substring(0, 4)), Convert.ToInt32([Date].Substring(4, 2)), Convert.ToInt32([Date].Substring(6, 2)))
                    Exit Function
            End Select
        Catch
            [CDate] = Date.Now
        End Try
    End Function

    ''' <summary>
    ''' Checks dd-MM-yyyy text and returns it re-formatted through DateSerial. Every failure,
    ''' including a short string, non-digits or a day beyond the month's length, surfaces as one
    ''' message, and the original exception is dropped.
    ''' </summary>
    Public Shared Function CekDate(ByVal [Date] As String) As String

        Try
            Dim lDate As DateTime
            Dim msgError As String = "Maaf, Periksa kembali format tanggal anda (dd-MM-yyyy)"
            Dim lDay As Integer = Convert.ToInt32([Date].Substring(0, 2))
            Dim lMonth As Integer = Convert.ToInt32([Date].Substring(3, 2))
            Dim lYear As Integer = Convert.ToInt32([Date].Substring(6, 4))

            ' Only upper bounds are tested; a month or day of 0 is not rejected here and is rolled
            ' back by DateSerial.
            If lMonth > 12 Then Throw New Exception(msgError)
            Select Case lMonth
                Case 1, 3, 5, 7, 8, 10, 12
                    If lDay > 31 Then Throw New Exception(msgError)
                Case 4, 6, 9, 11
                    If lDay > 30 Then Throw New Exception(msgError)
                Case 2
                    ' Any year divisible by 4 is given a 29-day February.
                    If (lYear Mod 4 = 0) Then
                        If lDay > 29 Then Throw New Exception(msgError)
                    Else
                        If lDay > 28 Then Throw New Exception(msgError)
                    End If
            End Select

            lDate = DateSerial(Convert.ToInt32([Date].Substring(6, 4)), Convert.ToInt32([Date].Substring(3, 2)), Convert.ToInt32([Date].Substring(0, 2)))
            Return Format(lDate, FORMAT_DATE)

        Catch ex As Exception
            Throw New Exception("Maaf, Periksa kembali format tanggal anda (dd-MM-yyyy)")
        End Try

    End Function

    ''' <summary>
    ''' Produces the yyyyMMdd text that CDate's second branch reads back.
    ''' </summary>
    Public Shared Function DStr(ByVal [date] As Date) As String
        DStr = Format([date], "yyyyMMdd")
    End Function

#End Region

#Region "Perhitunganan"

    ''' <summary>
    ''' Rounds to a whole number away from zero: 2.3 gives 3 and 2.0 stays 2. Zero and negatives
    ''' take the else branch, -Ceiling(-x), so -2.3 gives -3 and 0 gives 0.
    ''' </summary>
    Public Shared Function Bulat(ByVal nilai As Double) As Double
        If nilai > 0 Then
            If nilai = Int(nilai) Then
                Bulat = nilai
            Else
                Bulat = Int(nilai) + 1
            End If
        Else
            Bulat = -Math.Ceiling(-nilai)
        End If
    End Function

    ''' <summary>
    ''' Rounds the magnitude up to the next multiple of the bulat setting and restores the sign. The
    ''' optional xnsetup argument is replaced by that setting on the first line, so the caller's
    ''' value takes no effect. With a step of 50, 1230 gives 1250, -1230 gives -1250 and 1250 stays
    ''' 1250.
    ''' </summary>
    Public Shared Function pbulat(ByVal xnvalue As Double, Optional ByVal xnsetup As Double = 50) As Double
        xnsetup = Convert.ToDouble(DRAVANIX.Common.Methods.GetSettingParameter("bulat", DRAVANIX.Common.HisConfiguration.AppId))
        Dim xnsign As Integer = Math.Sign(xnvalue)
        xnvalue = Math.Abs(xnvalue)
        Dim xnmod As Double = xnvalue Mod xnsetup

        If xnsetup > 0 Then
            xnsetup = xnsetup
        Else
            xnsetup = 1
        End If

        If xnmod > 0 Then
            pbulat = (xnvalue - (xnvalue Mod xnsetup) + xnsetup) * xnsign
        Else
            pbulat = (xnvalue - (xnvalue Mod xnsetup)) * xnsign
        End If

    End Function


#End Region

#Region "format tulisan"

    ''' <summary>
    ''' Right-aligns a whole-number rendering with thousands separators in a field of size
    ''' characters and never truncates: 1234 at size 10 becomes 1,234 with five leading spaces. Zero
    ''' becomes a single space and then gets size more spaces, because its trimmed length is 0, so
    ''' the result is size + 1 characters long.
    ''' </summary>
    Public Shared Function NumberAlignment(ByVal value As Double, Optional ByVal size As Integer = 10) As String
        Dim s As String

        If value <> 0 Then
            s = Format(value, "#,##0")
        Else
            s = " "
        End If
        Dim blank As String = " "
        Dim lenBlank As Integer = 0
        lenBlank = -s.Trim().Length + size

        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank
                s = blank & s
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Maps the time value jam to a shift code using six boundaries read from settings on every
    ''' call; Convert.ToInt16 throws on a missing or non-numeric setting. Shifts 1 and 2 are
    ''' half-open ranges from a up to b, and shift 3 wraps past midnight, from shift3a up to 2400 or
    ''' from 0 up to shift3b. With boundaries 700, 1400, 1400, 2100, 2100 and 700, a jam of 2230 or
    ''' 300 gives 3 and 1000 gives 1. A value in no range returns Nothing.
    ''' </summary>
    Public Shared Function GetShift(ByVal jam As Integer) As String
        Dim kdshift As String
        Dim shift1a, shift1b, shift2a, shift2b, shift3a, shift3b As Integer
        shift1a = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift1a", DRAVANIX.Common.HisConfiguration.AppId))
        shift1b = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift1b", DRAVANIX.Common.HisConfiguration.AppId))
        shift2a = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift2a", DRAVANIX.Common.HisConfiguration.AppId))
        shift2b = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift2b", DRAVANIX.Common.HisConfiguration.AppId))
        shift3a = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift3a", DRAVANIX.Common.HisConfiguration.AppId))
        shift3b = Convert.ToInt16(DRAVANIX.Common.Methods.GetSettingParameter("shift3b", DRAVANIX.Common.HisConfiguration.AppId))
        If jam >= shift1a And jam < shift1b Then
            kdshift = "1"
        Else
            If jam >= shift2a And jam < shift2b Then
                kdshift = "2"
            Else
                If jam >= shift3a And jam < 2400 Then
                    kdshift = "3"
                Else
                    If jam >= 0 And jam < shift3b Then
                        kdshift = "3"
                    End If
                End If
            End If
        End If
        Return kdshift
    End Function
#End Region

#Region " Uang Racik "

    ''' <summary>
    ''' Returns 0 when nothing is selected or when the trimmed institution code equals the instkry
    ''' setting. Otherwise it loads the StdfieldDT record with the flduangr setting as field code
    ''' and the selected value as user code, and parses that record's Keterangan as Double; a
    ''' missing record gives 0, and non-numeric Keterangan text makes CDbl throw.
    ''' </summary>
    Public Shared Function GetUangR(ByVal kduangR As DropDownList, ByVal kdinstansi As String) As Double
        Dim nilaiUangR As Double = 0
        If IsNothing(kduangR.SelectedItem) Then
            nilaiUangR = 0
        Else
            If Trim(kdinstansi) = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                nilaiUangR = 0
            Else

                Dim stdDT As New StdfieldDT()
                With stdDT
                    .KdField = Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)
                    .KdUser = kduangR.SelectedItem.Value.Trim()
                    ' Keterangan is read only after SelectOne reports a row.
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        nilaiUangR = CDbl(.Keterangan.Value.Trim)
                    Else
                        nilaiUangR = 0
                    End If
                End With
                stdDT.Dispose()
                stdDT = Nothing
            End If
        End If
        Return nilaiUangR
    End Function
    ''' <summary>
    ''' Same lookup as GetUangR, without the institution exemption.
    ''' </summary>
    Public Shared Function GetUangRBbs(ByVal kduangR As DropDownList) As Double
        Dim nilaiUangR As Double = 0
        If IsNothing(kduangR.SelectedItem) Then
            nilaiUangR = 0
        Else

            Dim stdDT As New StdfieldDT()
            With stdDT
                .KdField = Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)
                .KdUser = kduangR.SelectedItem.Value.Trim()
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    nilaiUangR = CDbl(.Keterangan.Value.Trim)
                Else
                    nilaiUangR = 0
                End If
            End With
            stdDT.Dispose()
            stdDT = Nothing
        End If
        Return nilaiUangR
    End Function
    ''' <summary>
    ''' Like GetUangRBbs, but the looked-up amount is multiplied by varx. varx stays 1 unless the
    ''' item's group equals the grprkum setting; then it is qty divided by the bgrkum setting,
    ''' rounded up, so with bgrkum 10, qty 25 gives 3, 30 gives 3 and 31 gives 4. The item lookup
    ''' runs even when no list item is selected, in which case the result is 0.
    ''' </summary>
    Public Shared Function GetUangRWithVarX(ByVal kduangR As DropDownList, ByVal kdbarang As String, ByVal qty As Double) As Double
        Dim nilaiUangR As Double = 0
        Dim varx As Double = 1
        Dim kdgroupBrg As String = String.Empty
        Dim dt As New inventoryItem
        With dt
            .KdBarang = Trim(kdbarang)
            If .SelectForDataItem.Rows.Count > 0 Then
                kdgroupBrg = .Kdgroup.Value
                If Trim(kdgroupBrg) = Trim(Methods.GetSettingParameter("grprkum", HisConfiguration.AppId)) Then
                    varx = Math.Ceiling(qty / Convert.ToDouble(Methods.GetSettingParameter("bgrkum", HisConfiguration.AppId)))
                End If
            End If
        End With
        dt.Dispose()
        dt = Nothing

        If IsNothing(kduangR.SelectedItem) Then
            nilaiUangR = 0
        Else

            Dim stdDT As New StdfieldDT()
            With stdDT
                .KdField = Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)
                .KdUser = kduangR.SelectedItem.Value.Trim()
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    nilaiUangR = CDbl(.Keterangan.Value.Trim) * varx
                Else
                    nilaiUangR = 0
                End If
            End With
            stdDT.Dispose()
            stdDT = Nothing
        End If
        Return nilaiUangR
    End Function

    ''' <summary>
    ''' Same as GetUangRWithVarX, then adds TotUangR so callers can accumulate across lines: a
    ''' looked-up 500 with varx 3 and a running 1000 returns 2500. With no selection the result is
    ''' just TotUangR.
    ''' </summary>
    Public Shared Function GetUangRWithVarX_v2(ByVal kduangR As DropDownList, ByVal kdbarang As String, ByVal qty As Double, ByVal TotUangR As Double) As Double
        Dim nilaiUangR As Double = 0
        Dim varx As Double = 1
        Dim kdgroupBrg As String = String.Empty
        Dim dt As New inventoryItem
        With dt
            .KdBarang = Trim(kdbarang)
            If .SelectForDataItem.Rows.Count > 0 Then
                kdgroupBrg = .Kdgroup.Value
                If Trim(kdgroupBrg) = Trim(Methods.GetSettingParameter("grprkum", HisConfiguration.AppId)) Then
                    varx = Math.Ceiling(qty / Convert.ToDouble(Methods.GetSettingParameter("bgrkum", HisConfiguration.AppId)))
                End If
            End If
        End With
        dt.Dispose()
        dt = Nothing

        If IsNothing(kduangR.SelectedItem) Then
            nilaiUangR = 0
        Else

            Dim stdDT As New StdfieldDT()
            With stdDT
                .KdField = Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)
                .KdUser = kduangR.SelectedItem.Value.Trim()
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    nilaiUangR = CDbl(.Keterangan.Value.Trim) * varx
                Else
                    nilaiUangR = 0
                End If
            End With
            stdDT.Dispose()
            stdDT = Nothing
        End If
        nilaiUangR = nilaiUangR + TotUangR
        Return nilaiUangR
    End Function


#End Region

#Region "format Tanggal"

    ''' <summary>
    ''' Maps 1 to 12 to a month name and throws for any other number, including 0.
    ''' </summary>
    Public Shared Function GetMonthName(ByVal Bulan As Integer) As String
        Select Case Bulan
            Case 1
                Return "Januari"
            Case 2
                Return "Februari"
            Case 3
                Return "Maret"
            Case 4
                Return "April"
            Case 5
                Return "Mei"
            Case 6
                Return "Juni"
            Case 7
                Return "Juli"
            Case 8
                Return "Agustus"
            Case 9
                Return "September"
            Case 10
                Return "Oktober"
            Case 11
                Return "November"
            Case 12
                Return "Desember"
            Case Else
                Throw New Exception("Maaf, cek kembali bulan anda")
        End Select

    End Function

    ''' <summary>
    ''' Expects text that begins yyyyMM: characters 0 to 3 are the year and 4 to 5 the month, so a
    ''' dd-MM-yyyy string yields the wrong parts or throws. Returns 31, 30, 29 or 28, taking any
    ''' year divisible by 4 as leap.
    ''' </summary>
    Public Shared Function DayLengthInMonth(ByVal YearMonth As String) As Integer
        Try
            Dim msgError As String = "Maaf, Periksa kembali format tanggal anda (dd-MM-yyyy)"
            Dim lMonth As Integer = Convert.ToInt32(YearMonth.Substring(4, 2))
            Dim lYear As Integer = Convert.ToInt32(YearMonth.Substring(0, 4))

            ' A month above 12 goes to ExceptionManager.Publish; if that returns, the Select below
            ' matches no case and the function returns 0, as it also does for month 0.
            If lMonth > 12 Then ExceptionManager.Publish(New Exception(msgError))
            Select Case lMonth
                Case 1, 3, 5, 7, 8, 10, 12
                    Return 31
                Case 4, 6, 9, 11
                    Return 30
                Case 2
                    If (lYear Mod 4 = 0) Then
                        Return 29
                    Else
                        Return 28
                    End If
            End Select

        Catch ex As Exception
            ' The rethrown message carries the inner exception's full ToString text, stack trace
            ' included.
            Throw New Exception(ex.ToString())
        End Try


    End Function

#End Region

#Region "HelperControl"
    ''' <summary>
    ''' Clears the current selection first, because a DropDownList refuses to render with more than
    ''' one item marked Selected; the empty Catch covers an empty list, where SelectedItem is
    ''' Nothing. Then it selects the item whose value equals the trimmed argument and returns True.
    ''' When FindByValue returns Nothing, the resulting exception is caught and False is returned,
    ''' leaving no item explicitly selected.
    ''' </summary>
    Public Shared Function SelectListItem(ByRef list As DropDownList, ByVal value As String) As Boolean
        Try
            list.SelectedItem.Selected = False
        Catch ex As Exception
        End Try

        Try
            list.Items.FindByValue(Trim(value)).Selected = True
            SelectListItem = True
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as SelectListItem, but it matches display text against the trimmed argument.
    ''' </summary>
    Public Shared Function SelectListItemByText(ByRef list As DropDownList, ByVal value As String) As Boolean
        Try
            list.SelectedItem.Selected = False
        Catch ex As Exception
        End Try

        Try
            list.Items.FindByText(value.Trim).Selected = True
            SelectListItemByText = True
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns normally only when a HistoryResep row exists for the trimmed sale type and number
    ''' and no non-void byrBebas payment references that number. The history test runs first, so a
    ''' sale with no history row reports that even when a payment exists. JmlRec is reused and holds
    ''' the payment count for the final test.
    ''' </summary>
    Public Shared Sub CheckPaymentResepExist(ByVal JenisPenjualan As String, ByVal NoResep As String)
        Dim JmlRec As Integer
        Using HistResep As HistoryResep = New HistoryResep
            With HistResep
                .KdResep = Trim(JenisPenjualan)
                .NoResep = Trim(NoResep)
                JmlRec = .SelectByKdResepNoResep().Rows.Count
                If JmlRec = 0 Then
                    Throw New Exception("Maaf, Transaksi anda belum diposting")
                End If
            End With
        End Using

        Using pembayaran As New byrBebas()
            With pembayaran
                .Noresep = Trim(NoResep)
                JmlRec = .SelectByNoResepNotVoid().Rows.Count
            End With
        End Using

        If JmlRec > 0 Then
            Throw New Exception("Maaf, Transaksi anda sudah dibayar dan tidak bisa dibatal posting")
        End If


    End Sub
    ''' <summary>
    ''' Blank item, warehouse or location codes throw before any lookup, and so does a quantity of
    ''' zero or less. Then it loads the balance for the item at that warehouse and location: no row
    ''' throws, and a balance below jumlah throws a message naming the item and its balance. A
    ''' balance exactly equal to jumlah passes.
    ''' </summary>
    Public Shared Sub cekStock(ByVal kdbarang As String, ByVal kdgudang As String, ByVal kdlokasi As String, ByVal jumlah As Double)
        If Len(Trim(kdbarang)) = 0 Or _
            Len(Trim(kdgudang)) = 0 Or _
            Len(Trim(kdlokasi)) = 0 _
            Then
            Throw New Exception("Maaf, Cek kembali kode gudang, kode lokasi, dan Kode Item anda")
        End If

        If jumlah <= 0 Then
            Throw New Exception("Maaf, Kuantitas barang anda kurang atau sama dengan nol")
        End If


        Using itm As New inventoryItem()
            With itm
                If .CountSaldoByGdLokasi(Trim(kdbarang), Trim(kdgudang), Trim(kdlokasi)).Rows.Count > 0 Then

                    Dim stock As Double = 0
                    Dim nmbrg As String = String.Empty
                    stock = .Saldo.Value()
                    nmbrg = Trim(.Nmdesc1.Value)
                    If stock < jumlah Then
                        Throw New Exception(nmbrg + " pada gudang dan lokasi ini hanya ada " + CStr(stock) + ", tidak mencukupi untuk transaksi ini")
                    End If
                Else
                    Throw New Exception("Maaf, Barang ini tidak ada di gudang dan lokasi ini")
                End If
            End With
        End Using
    End Sub

    ''' <summary>The item's stock at the warehouse and location as the add-row panels show it, 0.00 where it has none.</summary>
    Public Shared Function StockText(ByVal kdbarang As String, ByVal kdgudang As String, ByVal kdlokasi As String) As String
        ' Uses the same CountSaldoByGdLokasi lookup as cekStock, so the figure shown matches what
        ' cekStock tests. Saldo is read only after a row is reported, and Format applies the
        ' current culture's separators.
        Using itm As New inventoryItem()
            If itm.CountSaldoByGdLokasi(Trim(kdbarang), Trim(kdgudang), Trim(kdlokasi)).Rows.Count > 0 Then Return Format(itm.Saldo.Value, "#,##0.00")
        End Using
        Return "0.00"
    End Function

    ''' <summary>
    ''' Throws only when the item exists, its master record has Cekexpired set and the expiry text
    ''' is blank after trimming; an unknown item code returns without error.
    ''' </summary>
    Public Shared Sub cekExpired(ByVal kdbarang As String, ByVal expired As String)
        If Len(Trim(kdbarang)) = 0 Then
            Throw New Exception("Maaf, Cek kembali Kode Item anda")
        End If

        Dim itm As New inventoryItem()

        With itm
            .KdBarang = kdbarang
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If .Cekexpired.Value = True AndAlso Len(Trim(expired)) = 0 Then
                    Throw New Exception("Maaf, Item dengan Kode " + Trim(kdbarang) + " harus diisi tgl expirednya karena telah ditentukan pada master item")
                End If
            End If
        End With
        itm.Dispose()
        itm = Nothing


    End Sub

    ''' <summary>
    ''' Reads the location's status code, then looks for a statusLokasiDT row that pairs that status
    ''' with TransId; any such row throws a message naming the transaction. An unknown location
    ''' yields an empty status, which is still looked up, so a row stored for an empty status would
    ''' apply to it.
    ''' </summary>
    Public Shared Sub cekStatusLokasi(ByVal kdgudang As String, ByVal kdlokasi As String, ByVal TransId As String)
        Dim KdStatus As String = String.Empty
        Dim KdTrans As String = TransId

        Dim lok As New Lokasi
        With lok
            .KdGudang = Trim(kdgudang)
            .KdLokasi = Trim(kdlokasi)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                KdStatus = Trim(.kdStatus.Value)
            Else
                KdStatus = String.Empty
            End If
        End With
        lok.Dispose()
        lok = Nothing

        Dim stlok As New statusLokasiDT()
        With stlok
            .KdStatus = Trim(KdStatus)
            .KdTrans = Trim(KdTrans)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Throw New Exception("Maaf, Gudang dan Lokasi ini tidak dapat melakukan transaksi " + Trim(.NmTrans.Value))
            End If

        End With
        stlok.Dispose()
        stlok = Nothing
    End Sub
    ''' <summary>
    ''' Only the warehouse on the user's login row, read through TableUserLogin, is compared. A
    ''' blank login warehouse allows any warehouse, and kdlokasi does not affect the outcome.
    ''' </summary>
    Public Shared Sub cekUserAuthority(ByVal kdgudang As String, ByVal kdlokasi As String, ByVal UserId As String)
        Dim KdGudangUser As String = String.Empty
        Dim KdLokasiUser As String = String.Empty
        Dim KdGudangLokasiUser As String = String.Empty
        Dim oUser As New DRAVANIX.Common.BussinessRules.User()

        With oUser
            .UserID = UserId.Trim()
            .KdGudang = kdgudang.Trim()
            .KdLokasi = kdlokasi.Trim()
            .App = "FM_"
            Dim dtUser As DataTable = TableUserLogin(.UserID)
            If dtUser.Rows.Count > 0 Then
                KdGudangUser = ProcessNull.GetString(dtUser.Rows(0).Item("KdGudang"))
            End If
        End With

        oUser.Dispose()
        oUser = Nothing

        If Len(Trim(KdGudangUser)) > 0 Then
            If Trim(KdGudangUser) <> Trim(kdgudang) Then
                Throw New Exception("Maaf, Anda tidak berhak untuk melakukan transaksi pada gudang dan lokasi ini.")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets CausesValidation on the Update link of one grid item. The link is found two levels
    ''' down, as a control whose type name is DataGridLinkButton and whose text equals the grid's
    ''' EditCommandColumn UpdateText, so any other link with the same caption is changed too.
    ''' GetUpdateColumnText rescans the columns for each link button it checks.
    ''' </summary>
    Public Shared Sub SetUpdateCommandCausesValidation(ByVal grd As DataGrid, ByVal item As DataGridItem, ByVal fEnable As Boolean)
        If (item.HasControls()) Then
            For Each objControl As Control In item.Controls
                If (objControl.HasControls()) Then
                    For Each objControl2 As Control In objControl.Controls
                        If objControl2.GetType().Name.Equals("DataGridLinkButton") Then
                            Dim lBut As LinkButton = CType(objControl2, LinkButton)
                            If lBut.Text.Equals(GetUpdateColumnText(grd)) Then
                                lBut.CausesValidation = fEnable
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Forwards with isSelectAll set to False.
    ''' </summary>
    Public Shared Sub SetDropDownLisToRuang(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        SetDropDownLisToRuang(list, fIncludeSep, False)
    End Sub
    ''' <summary>
    ''' Rebuilds the list from each ruang row whose aktif column is true, with nmruang as text and
    ''' kdruang as value. When rows exist, a first entry is added: [SELECT ALL] with an empty value
    ''' if isSelectAll, or else a blank separator valued one space if fIncludeSep, so isSelectAll
    ''' wins. An empty table leaves the list empty, with no separator.
    ''' </summary>
    Public Shared Sub SetDropDownLisToRuang(ByVal list As DropDownList, ByVal fIncludeSep As Boolean, ByVal isSelectAll As Boolean)

        Dim dt As DataTable
        Dim oRuang As New ruang
        dt = oRuang.SelectAll

        Dim rowCount As Integer = dt.Rows.Count
        Dim i As Integer
        With list
            .Items.Clear()
            If rowCount > 0 Then
                i = 1
                If isSelectAll Then
                    .Items.Add(New ListItem("[SELECT ALL]", ""))
                Else
                    If fIncludeSep Then .Items.Add(New ListItem("   ", " "))
                End If
                While (i <= rowCount)
                    ' CType throws if aktif holds DBNull.
                    If CType(dt.Rows(i - 1).Item("aktif"), Boolean) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(dt.Rows(i - 1).Item("nmruang")), ProcessNull.GetString(dt.Rows(i - 1).Item("kdruang"))))
                    End If
                    i += 1
                End While
            End If
        End With
        oRuang.Dispose()
        oRuang = Nothing

        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' The active room classes (Kelas.SelectAll): name as text, kdkelas as value.
    ''' </summary>
    Public Shared Sub SetDropDownListToKelas(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = False)
        Dim oKelas As New Kelas
        Dim dt As DataTable = oKelas.SelectAll
        With list
            .Items.Clear()
            ' The separator is added before rows are read, so even an empty table leaves one blank
            ' entry; aktif goes through ProcessNull.GetBoolean, and text and value are trimmed,
            ' unlike the ruang loop above.
            If fIncludeSep Then .Items.Add(New ListItem("   ", " "))
            For Each dr As DataRow In dt.Rows
                If ProcessNull.GetBoolean(dr.Item("aktif")) Then
                    .Items.Add(New ListItem(ProcessNull.GetString(dr.Item("nmkelas")).Trim, ProcessNull.GetString(dr.Item("kdkelas")).Trim))
                End If
            Next
        End With
        oKelas.Dispose()
        oKelas = Nothing
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Shows or hides a panel along with the validators that are its direct children; nested
    ''' validators are not visited. When hiding, each validator is hidden before Validate is called;
    ''' for validators derived from BaseValidator, Validate on an invisible validator resets IsValid
    ''' to true, so a hidden one does not keep the page invalid. The panel itself is set last.
    ''' </summary>
    Public Shared Sub ShowPanel(ByRef panel As Panel, ByVal visible As Boolean)
        For Each c As Control In panel.Controls
            If TypeOf c Is IValidator Then
                Dim validator As IValidator = CType(c, IValidator)
                c.Visible = visible
                If Not visible Then
                    validator.Validate()
                End If
            End If
        Next


        panel.Visible = visible
    End Sub
    ''' <summary>
    ''' Like the ruang filler, but keeps only rows where both aktif and visible are true; And does
    ''' not short-circuit, so both casts always run.
    ''' </summary>
    Public Shared Sub SetDropDownLisToPenunjangMedisVisible(ByVal list As DropDownList, ByVal fIncludeSep As Boolean, ByVal isSelectAll As Boolean)

        Dim dt As DataTable
        Dim oPnjmedis As New pnjmedis
        dt = oPnjmedis.SelectAll

        Dim rowCount As Integer = dt.Rows.Count
        Dim i As Integer
        With list
            .Items.Clear()
            If rowCount > 0 Then
                i = 1
                If isSelectAll Then
                    .Items.Add(New ListItem("[SELECT ALL]", ""))
                Else
                    If fIncludeSep Then .Items.Add(New ListItem("   ", " "))
                End If
                While (i <= rowCount)
                    If CType(dt.Rows(i - 1).Item("aktif"), Boolean) And CType(dt.Rows(i - 1).Item("visible"), Boolean) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(dt.Rows(i - 1).Item("nmpmedis")), ProcessNull.GetString(dt.Rows(i - 1).Item("kdpmedis"))))
                    End If
                    i += 1
                End While
            End If
        End With
        oPnjmedis.Dispose()
        oPnjmedis = Nothing

        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Fills from stdfield rows for one field code, skipping inactive rows; the separator has empty
    ''' text and the value none. Clear runs only when rows exist, so an empty result keeps the
    ''' list's old items.
    ''' </summary>
    Public Shared Sub SetDropDownLisToStdData(ByVal list As DropDownList, ByVal kdField As String, _
            Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim stdDT As New stdfield()
        stdDT.Kdfield = kdField
        dt = stdDT.SelectByKdField
        Dim rowCount As Integer = dt.Rows.Count
        Dim i As Integer
        Dim isDefault As String = String.Empty
        If rowCount > 0 Then
            With list
                i = 1
                .Items.Clear()
                If (fIncludeSep) Then .Items.Add(New ListItem("", "none"))

                While (i <= rowCount)
                    If ProcessNull.GetBoolean(dt.Rows(i - 1).Item("Aktif")) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(dt.Rows(i - 1).Item("nmkduser")), ProcessNull.GetString(dt.Rows(i - 1).Item("kduser"))))
                    End If

                    ' The default is the kduser of the last row flagged isDefault, active or not.
                    ' With no default, the empty value matches no item and SelectListItem returns
                    ' False.
                    If (ProcessNull.GetBoolean(dt.Rows(i - 1).Item("isDefault"))) Then
                        isDefault = ProcessNull.GetString(dt.Rows(i - 1).Item("kduser"))
                    End If

                    i += 1
                End While

            End With
            SelectListItem(list, isDefault.Trim)
        End If
        dt.Dispose()
        dt = Nothing
        stdDT.Dispose()
        stdDT = Nothing
    End Sub

    ''' <summary>
    ''' Lists each stdfield row for the field code, active or not, through the connection-string
    ''' constructor; the separator is a single space valued 0. An empty result leaves the list
    ''' untouched, and Select with no filter returns all rows.
    ''' </summary>
    Public Shared Sub SetDropDownLisToStdDataDouble(ByVal list As DropDownList, ByVal kdField As String, _
            Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim stdDT As New stdfield(HisConfiguration.ConnectionString)
        stdDT.Kdfield = kdField
        dt = stdDT.SelectByKdField
        With list
            Dim rows() As DataRow = dt.Select
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                .Items.Clear()
                If (fIncludeSep) Then .Items.Add(New ListItem(" ", "0"))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmkduser")), ProcessNull.GetString(rows(i - 1).Item("kduser"))))
                    i += 1
                End While
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same source as SetDropDownLisToStdDataDouble, but each text is the code, a space and then
    ''' the name, so code A1 with name X shows A1 X; the separator is three spaces valued one space.
    ''' </summary>
    Public Shared Sub SetDropDownLisToLabel(ByVal list As DropDownList, ByVal kdField As String, _
            Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim stdDT As New stdfield(HisConfiguration.ConnectionString)
        stdDT.Kdfield = kdField
        dt = stdDT.SelectByKdField
        With list
            Dim rows() As DataRow = dt.Select
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                .Items.Clear()
                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("kduser")) & " " & _
                            ProcessNull.GetString(rows(i - 1).Item("nmkduser")), _
                            ProcessNull.GetString(rows(i - 1).Item("kduser"))))
                    i += 1
                End While
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps only active line rows; aktif is cast directly, so DBNull throws. Clear sits inside the
    ''' row check, so an empty table leaves the list as it was.
    ''' </summary>
    Public Shared Sub SetDropDownLisToProductAccount(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtLine As New line()
        dt = dtLine.SelectAll
        With list
            Dim rows() As DataRow = dt.Select
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                .Items.Clear()
                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    If CType(rows(i - 1).Item("aktif"), Boolean) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("NmLine")), _
                            ProcessNull.GetString(rows(i - 1).Item("KdLine"))))
                    End If
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Lists the locations for the trimmed warehouse code whose discontinue flag is false. Clear
    ''' runs before the row check, so an unknown warehouse leaves the list empty, with no separator.
    ''' </summary>
    Public Shared Sub SetDropDownLisToLokasi(ByVal list As DropDownList, ByVal kdGudang As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtLokasi As New Lokasi()
        With dtLokasi
            .KdGudang = Trim(kdGudang)
            dt = .SelectByKdGudang
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    If Not CType(rows(i - 1).Item("discontinue"), Boolean) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("NmLokasi")), _
                            ProcessNull.GetString(rows(i - 1).Item("KdLokasi"))))
                    End If
                    i += 1
                End While
            End If
        End With
    End Sub

    ''' <summary>
    ''' Lists every poli row with no activity filter; the separator is added only when rows exist.
    ''' </summary>
    Public Shared Sub SetDropDownLisToPoli(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtPoli As New Poli()
        dt = dtPoli.SelectAll
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmpoli")), _
                        ProcessNull.GetString(rows(i - 1).Item("kdpoli"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Rows come from SelectByAktif, and this loop adds each of them without testing aktif itself.
    ''' </summary>
    Public Shared Sub SetDropDownLisToPMedis(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtPmedis As New PenunjangMedis()
        dt = dtPmedis.SelectByAktif
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmpmedis")), _
                        ProcessNull.GetString(rows(i - 1).Item("kdpmedis"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Lists every gudang row, unfiltered.
    ''' </summary>
    Public Shared Sub SetDropDownLisToGudang(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtGudang As New gudang()
        dt = dtGudang.SelectAll
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmGudang")), _
                        ProcessNull.GetString(rows(i - 1).Item("kdGudang"))))
                    i += 1
                End While
            End If
        End With
    End Sub


    ''' <summary>
    ''' Lists the rows SelectddlResep returns for the trimmed prescription number, with the name as
    ''' text and counter as value. Unlike the fillers above, it throws when nothing comes back,
    ''' after the list has already been cleared, so callers see an empty list along with the error.
    ''' </summary>
    Public Shared Sub SetDropDownLisToResep(ByVal list As DropDownList, ByVal noresep As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dt1 As New resepDt
        With dt1
            .Noresep = Trim(noresep)
            dt = dt1.SelectddlResep
        End With

        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmdesc1")), _
                        ProcessNull.GetString(rows(i - 1).Item("counter"))))
                    i += 1
                End While
            Else
                Throw New Exception("Maaf, Belum ada obat racikan utama dalam no resep ini")
            End If
        End With
    End Sub
    Public Shared Sub SetDropDownLisToResepRd(ByVal list As DropDownList, ByVal noresep As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        ' Named by its full namespace path, which separates it from the resepDt used in
        ' SetDropDownLisToResep; the throw rule is the same.
        Dim dt1 As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
        With dt1
            .Noresep = Trim(noresep)
            dt = dt1.SelectddlResep
        End With

        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmdesc1")), _
                        ProcessNull.GetString(rows(i - 1).Item("counter"))))
                    i += 1
                End While
            Else
                Throw New Exception("Maaf, Belum ada obat racikan utama dalam no resep ini")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern through ResepRiDt, with the same throw when no rows come back.
    ''' </summary>
    Public Shared Sub SetDropDownLisToResepRI(ByVal list As DropDownList, ByVal noresep As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dt1 As New ResepRiDt()
        With dt1
            .Noresep = Trim(noresep)
            dt = dt1.SelectddlResep
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmdesc1")), _
                        ProcessNull.GetString(rows(i - 1).Item("counter"))))
                    i += 1
                End While
            Else
                Throw New Exception("Maaf, Belum ada obat racikan utama dalam no resep ini")
            End If
        End With

    End Sub
    ''' <summary>
    ''' Same pattern through resepBebasDt, with the same throw when no rows come back.
    ''' </summary>
    Public Shared Sub SetDropDownLisToResepBbs(ByVal list As DropDownList, ByVal noresep As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dt1 As New resepBebasDt
        With dt1
            .Noresep = Trim(noresep)
            dt = dt1.SelectddlResep
        End With

        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmdesc1")), _
                        ProcessNull.GetString(rows(i - 1).Item("counter"))))
                    i += 1
                End While
            Else
                Throw New Exception("Maaf, Belum ada obat racikan utama dalam no resep ini")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern through resepOdcDt, with the same throw when no rows come back.
    ''' </summary>
    Public Shared Sub SetDropDownLisToResepOdc(ByVal list As DropDownList, ByVal noresep As String, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dt1 As New resepOdcDt
        With dt1
            .Noresep = Trim(noresep)
            dt = dt1.SelectddlResep
        End With

        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmdesc1")), _
                        ProcessNull.GetString(rows(i - 1).Item("counter"))))
                    i += 1
                End While
            Else
                Throw New Exception("Maaf, Belum ada obat racikan utama dalam no resep ini")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Lists every bank row, with nmbank as text and kdbank as value.
    ''' </summary>
    Public Shared Sub SetDropDownLisToBank(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim dtBank As New bank()
        dt = dtBank.SelectAll()
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmbank")), _
                        ProcessNull.GetString(rows(i - 1).Item("kdbank"))))
                    i += 1
                End While
            End If
        End With


    End Sub


    ''' <summary>
    ''' Lists the alternative units defined for the trimmed item code, with nmsatuanalt as text and
    ''' satuanalt as value, and throws when the list ends up empty. The separator is added only when
    ''' rows exist, so an item with no conversions always throws.
    ''' </summary>
    Public Shared Sub SetDropDownLisToSatuan(ByVal list As DropDownList, ByVal kdBarang As String, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim oFaktor As New faktor
        With oFaktor
            .KdBarang = Trim(kdBarang)
            dt = .SelectBykdBarang
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmsatuanalt")), _
                        ProcessNull.GetString(rows(i - 1).Item("satuanalt"))))
                    i += 1
                End While
            End If
        End With

        If list.Items.Count = 0 Then
            Throw New Exception("Maaf, Periksa kembali konversi item anda")
        End If
    End Sub
    ''' <summary>
    ''' Lists every kemasanHd row, unfiltered.
    ''' </summary>
    Public Shared Sub SetDropDownLisToEmbalace(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim kemasan As New kemasanHd
        dt = kemasan.SelectAll
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmkemas")), _
                        ProcessNull.GetString(rows(i - 1).Item("kdkemas"))))
                    i += 1
                End While
            End If
        End With

    End Sub

    ''' <summary>
    ''' Semua comes first with an empty value, so after the rebuild it is the item a DropDownList
    ''' shows by default.
    ''' </summary>
    Public Shared Sub SetDropDownLisToJenisResep(ByVal list As DropDownList)
        With list
            .Items.Clear()

            .Items.Add(New ListItem("Semua", ""))
            .Items.Add(New ListItem("Rawat Inap", "RI_"))
            .Items.Add(New ListItem("Rawat Jalan", "RJ_"))
            .Items.Add(New ListItem("Rawat Darurat", "RD_"))
            .Items.Add(New ListItem("Obat Bebas", "BB_"))
        End With
    End Sub
    ''' <summary>
    ''' Carries MD_ and FM_ entries in place of BB_.
    ''' </summary>
    Public Shared Sub SetDropDownLisToTipeTransaksi(ByVal list As DropDownList)
        With list
            .Items.Clear()

            .Items.Add(New ListItem("Semua", ""))
            .Items.Add(New ListItem("Rawat Inap", "RI_"))
            .Items.Add(New ListItem("Rawat Jalan", "RJ_"))
            .Items.Add(New ListItem("Rawat Darurat", "RD_"))
            .Items.Add(New ListItem("Penunjang Medis", "MD_"))
            .Items.Add(New ListItem("Penjualan Resep", "FM_"))
        End With
    End Sub
    ''' <summary>
    ''' Same codes as SetDropDownLisToJenisResep minus Semua, so one concrete code is always the
    ''' default.
    ''' </summary>
    Public Shared Sub SetDropDownLisToJenisResep2(ByVal list As DropDownList)
        With list
            .Items.Clear()
            .Items.Add(New ListItem("Rawat Inap", "RI_"))
            .Items.Add(New ListItem("Rawat Jalan", "RJ_"))
            .Items.Add(New ListItem("Rawat Darurat", "RD_"))
            .Items.Add(New ListItem("Obat Bebas", "BB_"))
        End With
    End Sub

    ''' <summary>
    ''' SetDropDownLisToJenisResep without the BB_ entry.
    ''' </summary>
    Public Shared Sub SetDropDownLisToJenisResepApp(ByVal list As DropDownList)
        With list
            .Items.Clear()

            .Items.Add(New ListItem("Semua", ""))
            .Items.Add(New ListItem("Rawat Inap", "RI_"))
            .Items.Add(New ListItem("Rawat Jalan", "RJ_"))
            .Items.Add(New ListItem("Rawat Darurat", "RD_"))

        End With
    End Sub



    ''' <summary>
    ''' Throws when the Closing record for tgltrans marks the module closed. Under the default
    ''' binary comparison, moduleId must be exactly fm_, rj_ or ri_ in lowercase, and any other id
    ''' never throws. The Boolean result is never assigned, so a normal return yields False, and
    ''' callers learn of a closed period only through the exception.
    ''' </summary>
    Public Shared Function CekClosingDate(ByVal tgltrans As Date, ByVal moduleId As String) As Boolean
        Dim Close As New Closing
        Dim isTutup As Boolean
        Dim modul As String

        With Close
            .TglTrans = tgltrans
            Dim dt As DataTable
            dt = .SelectClosingDate()

            If dt.Rows.Count > 0 Then
                Dim moduleID1 As String
                moduleID1 = moduleId
                Select Case moduleID1
                    Case "fm_"
                        isTutup = Close.Tutup_FM.Value
                        modul = "Farmasi"
                    Case "rj_"
                        isTutup = Close.Tutup_RJ.Value
                        modul = "Rawat Jalan"
                    Case "ri_"
                        isTutup = Close.Tutup_RI.Value
                        modul = "Rawat Inap"
                End Select
            Else
                isTutup = False
            End If

            If isTutup Then
                Throw New Exception("Transaksi " & modul & " Untuk Tanggal " & Format(tgltrans, FORMAT_DATE) & " Sudah Di Tutup")
            End If
        End With
    End Function

    ''' <summary>
    ''' Declared without Shared, so unlike the rest of the class it needs an instance. Returns True
    ''' only when a HistoryCloseTransaksi row exists for the trimmed code and process date and its
    ''' Posting flag is set.
    ''' </summary>
    Public Function CekCloseTransaksi(ByVal kdTransaksi As String, ByVal tglTrans As DateTime) As Boolean
        Dim oHistoryClose As New HistoryCloseTransaksi()
        Dim cekCloseTrans As Boolean = False
        With oHistoryClose
            .KdTransaksi = kdTransaksi.Trim
            .TglProses = tglTrans
            If .SelectByKdTransaksiTglProses.Rows.Count > 0 Then
                If .Posting.Value Then
                    cekCloseTrans = True
                End If
            End If
        End With
        oHistoryClose.Dispose()
        oHistoryClose = Nothing
        Return cekCloseTrans
    End Function
    ''' <summary>
    ''' Like NumberAlignment, except that zero renders as 0 and so still fills a size-character
    ''' field: 0 at size 10 gives nine spaces and then 0.
    ''' </summary>
    Public Shared Function CurrencyAlignment(ByVal value As Double, Optional ByVal size As Integer = 10) As String
        Dim s As String
        If value <> 0 Then
            s = Format(value, "#,##0")
        Else
            s = "0"
        End If
        Dim blank As String = " "
        Dim lenBlank As Integer = 0
        lenBlank = -s.Trim().Length + size
        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank
                s = blank & s
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Pads on the right up to size characters and returns a longer value whole: ab at size 5 gives
    ''' ab followed by three spaces. Len of Nothing is 0, so Nothing yields size spaces.
    ''' </summary>
    Public Shared Function StringLeftAlignment(ByVal value As String, Optional ByVal size As Integer = 10) As String
        Dim s As String = value
        Dim blank As String = " "
        Dim lenBlank As Integer = 0
        lenBlank = -Len(s) + size
        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank
                s = s & blank
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Appends the whole value once for each missing character, so it reaches exactly size only for
    ''' one-character values: a dash at size 10 gives ten dashes, while ab at size 10 is appended 8
    ''' times, for 18 characters.
    ''' </summary>
    Public Shared Function ReplicateString(ByVal value As String, Optional ByVal size As Integer = 10) As String
        Dim s As String = value
        Dim lenBlank As Integer = 0
        lenBlank = -Len(s) + size
        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank
                s = s & value
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Left-pads up to size characters without truncating: ab at size 5 gives three spaces and then
    ''' ab.
    ''' </summary>
    Public Shared Function StringRightAlignment(ByVal value As String, Optional ByVal size As Integer = 10) As String
        Dim s As String = value
        Dim blank As String = " "
        Dim lenBlank As Integer = 0
        lenBlank = -Len(s) + size
        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank
                s = blank & s
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' Trims, then adds one space on each side for each pair of missing characters; integer
    ''' division drops an odd leftover, so abc at size 10 gets 3 spaces on each side, 9 characters
    ''' in all. value must not be Nothing, since Trim is called on it.
    ''' </summary>
    Public Shared Function StringCenterAlignment(ByVal value As String, Optional ByVal size As Integer = 10) As String
        Dim s As String = value.Trim()
        Dim blank As String = " "
        Dim lenBlank As Integer = 0
        lenBlank = -Len(s) + size
        If lenBlank > 0 Then
            For i As Integer = 1 To lenBlank \ 2
                s = blank & s & blank
            Next
        End If
        Return s
    End Function
    ''' <summary>
    ''' The day is written without zero padding, so day 5 of month 3 gives 5 Maret followed by the
    ''' four-digit year.
    ''' </summary>
    Public Shared Function DateToIndonesianFormat(ByVal tanggal As DateTime) As String
        Dim bulan As String
        Select Case Month(tanggal)
            Case 1
                bulan = "Januari"
            Case 2
                bulan = "Februari"
            Case 3
                bulan = "Maret"
            Case 4
                bulan = "April"
            Case 5
                bulan = "Mei"
            Case 6
                bulan = "Juni"
            Case 7
                bulan = "Juli"
            Case 8
                bulan = "Agustus"
            Case 9
                bulan = "September"
            Case 10
                bulan = "Oktober"
            Case 11
                bulan = "November"
            Case 12
                bulan = "Desember"
        End Select
        DateToIndonesianFormat = Day(tanggal) & " " & bulan & " " & Year(tanggal)
    End Function
    Public Shared Sub MsgBox(ByVal AspxPage As System.Web.UI.Page, ByVal Msg As String)
        ' Strips single quotes so the text cannot end the JavaScript string literal, then
        ' registers an alert under the fixed key __MsgBox; RegisterStartupScript keeps only the
        ' first script for a key, so a second call in the same request is ignored.
        AspxPage.RegisterStartupScript("__MsgBox", "<script language='javascript'>alert('" + Msg.Replace("'", "").ToString() + "');</script>")
    End Sub
    Public Shared Sub Focus(ByVal Aspx As Page, ByVal ControlID As String)
        ' ControlID goes straight into getElementById, so it must be the client-side id; select
        ' after focus highlights the box's current text. The fixed key __Focus means the first
        ' call in a request wins.
        Aspx.RegisterStartupScript("__Focus", "<script language='javascript'>document.getElementById('" & ControlID & "').focus();document.getElementById('" & ControlID & "').select();</script>")
    End Sub
    ''' <summary>
    ''' Same as SetDropDownLisToStdData, but rows come from SelectByKdFieldByNmKdUser and the
    ''' separator is two spaces valued one space; the default is still taken from the last isDefault
    ''' row and picked through SelectListItem.
    ''' </summary>
    Public Shared Sub SetDropDownLisToStdDataOrderByNmKdUser(ByVal list As DropDownList, ByVal kdField As String, _
        Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim stdDT As New StdfieldDT
        With stdDT
            .KdField = kdField
            dt = .SelectByKdFieldByNmKdUser
        End With
        Dim rowCount As Integer = dt.Rows.Count
        Dim i As Integer
        Dim isDefault As String = String.Empty
        If rowCount > 0 Then
            With list
                i = 1
                .Items.Clear()
                If (fIncludeSep) Then .Items.Add(New ListItem("  ", " "))
                While (i <= rowCount)
                    If ProcessNull.GetBoolean(dt.Rows(i - 1).Item("aktif")) Then
                        .Items.Add(New ListItem(ProcessNull.GetString(dt.Rows(i - 1).Item("nmkduser")), ProcessNull.GetString(dt.Rows(i - 1).Item("kduser"))))
                    End If
                    If (ProcessNull.GetBoolean(dt.Rows(i - 1).Item("isDefault"))) Then
                        isDefault = ProcessNull.GetString(dt.Rows(i - 1).Item("kduser"))
                    End If
                    i += 1
                End While
            End With
            SelectListItem(list, isDefault.Trim)
        End If
        dt.Dispose()
        dt = Nothing
        stdDT.Dispose()
        stdDT = Nothing
    End Sub
    ''' <summary>
    ''' Reads the same line table as SetDropDownLisToProductAccount, but lists every row regardless
    ''' of aktif.
    ''' </summary>
    Public Shared Sub SetDropDownLisToKelompokItem(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim dt As DataTable
        Dim dtLine As New line()
        dt = dtLine.SelectAll
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("   ", " "))
                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmline")), _
                            ProcessNull.GetString(rows(i - 1).Item("kdline"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' The kdBarang argument serves as the stdfield field code, not as an item key; the optional
    ''' first entry SEMUA carries the value ALL instead of a blank.
    ''' </summary>
    Public Shared Sub SetDropDownLisToGroupItem(ByVal list As DropDownList, ByVal kdBarang As String, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim Group As New StdfieldDT
        With Group
            .KdField = Trim(kdBarang)
            dt = .SelectByKdField
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("SEMUA", "ALL"))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmkduser")), _
                        ProcessNull.GetString(rows(i - 1).Item("kduser"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern as SetDropDownLisToGroupItem, with jenispemesan as the field code.
    ''' </summary>
    Public Shared Sub SetDropDownLisToJenisPurchaseOrder(ByVal list As DropDownList, ByVal jenispemesan As String, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim Group As New StdfieldDT
        With Group
            .KdField = Trim(jenispemesan)
            dt = .SelectByKdField
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("SEMUA", "ALL"))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmkduser")), _
                        ProcessNull.GetString(rows(i - 1).Item("kduser"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern as SetDropDownLisToGroupItem, with statuspo as the field code.
    ''' </summary>
    Public Shared Sub SetDropDownLisToStatusPO(ByVal list As DropDownList, ByVal statuspo As String, Optional ByVal fIncludeSep As Boolean = True)

        Dim dt As DataTable
        Dim Group As New StdfieldDT
        With Group
            .KdField = Trim(statuspo)
            dt = .SelectByKdField
        End With
        With list
            Dim rows() As DataRow = dt.Select
            .Items.Clear()
            If (rows.Length > 0) Then
                Dim i As Integer = 1

                If (fIncludeSep) Then .Items.Add(New ListItem("SEMUA", "ALL"))

                While (i <= rows.Length)
                    .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("nmkduser")), _
                        ProcessNull.GetString(rows(i - 1).Item("kduser"))))
                    i += 1
                End While
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns the trimmed NmKdUser of the StdfieldDT record for the two codes; the SelectOne
    ''' result is not inspected, so the value read is whatever NmKdUser holds after that call.
    ''' </summary>
    Public Shared Function GetNmUserFromSTDFIELDDT(ByVal kdFields As String, ByVal kdUser As SqlTypes.SqlString) As String
        Using oStdField As New StdfieldDT()
            With oStdField
                .KdField = kdFields
                .KdUser = kdUser

                .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Return .NmKdUser.Value.Trim()
            End With
        End Using
    End Function

    ''' <summary>
    ''' flag is lowercased before the compare, so SatuanKC and satuankc both return Satuankc; an
    ''' unknown flag or item gives an empty SqlString, not SqlString.Null.
    ''' </summary>
    Public Shared Function GetKdSatuanBarang(ByVal kdBarang As SqlTypes.SqlString, ByVal flag As String) As SqlTypes.SqlString
        Dim itm As New inventoryItem
        With itm
            .KdBarang = kdBarang
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Select Case LCase(flag)
                    Case "satuankc"
                        Return .Satuankc
                    Case "satuanbs"
                        Return .Satuanbs

                    Case Else
                        Return New SqlTypes.SqlString(String.Empty)
                End Select
            Else
                Return New SqlTypes.SqlString(String.Empty)
            End If
        End With
    End Function

#End Region

#Region "Non Behavior"

#Region "Login"
    ''' <summary>
    ''' Returns the table from the user record's SelectOneByUserID for the trimmed id; the New
    ''' DataTable assigned first is replaced by that result.
    ''' </summary>
    Public Shared Function TableUserLogin(ByVal UserID As String) As DataTable
        Dim dtUserLogin As DataTable
        Dim oUser As New DRAVANIX.BussinessRules.dravanixUser
        dtUserLogin = New DataTable
        With oUser
            .UserID = UserID.Trim
            dtUserLogin = .SelectOneByUserID
        End With
        oUser.Dispose()
        oUser = Nothing
        Return dtUserLogin
    End Function
    ''' <summary>
    ''' Returns the menu rows allowed for the user group under AppID; here too the first New
    ''' DataTable is replaced.
    ''' </summary>
    Public Shared Function TableMenuAuthorization(ByVal UserGroudID As String, ByVal AppID As String) As DataTable
        Dim dtMenuAuthorization As DataTable
        Dim oMenu As New DRAVANIX.Common.BussinessRules.Menu
        dtMenuAuthorization = New DataTable
        dtMenuAuthorization = oMenu.SelectMenuAuthorizationByUserGroupID(UserGroudID, AppID)
        oMenu.Dispose()
        oMenu = Nothing
        Return dtMenuAuthorization
    End Function
    ''' <summary>
    ''' Builds the whole navigation bar as one HTML string; the children of each top item come from
    ''' CreateSubMenu. A Url or ImageUrl of # or empty drops the href or the image; otherwise it is
    ''' joined to PageBase.UrlBase, with /secure/ in front of page urls. A true Line flag adds a
    ''' dotted bottom border.
    ''' </summary>
    Public Shared Function CreateMenu(ByVal MenuAuthorization As DataTable) As String
        Dim menu As String = String.Empty
        Dim dr As DataRow
        ' Top items are header rows that have a parent id set, not rows with a null parent, and
        ' the counter column orders them.
        Dim rows() As DataRow = MenuAuthorization.Select("ParentMenuID IS NOT Null AND HeaderDetail = 'H'", "counter")

        menu = menu & "<span class=""preload1""></span> <span class=""preload2""></span>"
        menu = menu & "<div style=""width:100%;border-bottom:#394376 solid 1px;"" > <ul id=""nav"">"
        Dim lblStyle As String = ""
        Dim stringUrl As String = ""
        Dim imgUrl As String = ""
        For Each dr In rows

            stringUrl = IIf(CStr(dr("Url")) = "#" Or CStr(dr("Url")) = "", _
                    "", "href=""" & PageBase.UrlBase & "/secure/" & CStr(dr("Url")) & """").ToString.Trim
            lblStyle = IIf(CBool(dr("Line")), _
                    "style=""border-bottom-style:dotted;border-bottom-color:White;border-bottom-width:1px""", _
                    "").ToString.Trim

            imgUrl = IIf(CStr(dr("ImageUrl")) = "#" Or CStr(dr("ImageUrl")) = "", _
                "", "<img src=""" & PageBase.UrlBase & "/" & CStr(dr("ImageUrl")) & """ alt="" border=""0"" align='absmiddle'/>&nbsp;").ToString.Trim

            If CStr(dr("HeaderDetail")).Trim = "H" Then
                menu = menu & "<li " & lblStyle & " class=""top""><a " & stringUrl & " class=""top_link"" ><span class=""down"">" & imgUrl & CStr(dr("Caption")) & "</span></a>"
                menu = menu & CreateSubMenu(True, MenuAuthorization, CStr(dr("MenuID")))
                menu = menu & "</li>"
            Else
                menu = menu & "<li " & lblStyle & " class=""top""><a " & stringUrl & " class=""top_link"" ><span>" & imgUrl & CStr(dr("Caption")) & "</span></a></li>"
            End If


        Next
        menu = menu & "</ul></div>"
        Return menu
    End Function
    ''' <summary>
    ''' Renders the children of MenuID in counter order, recursing for each child that is a header.
    ''' The first level uses a list with class sub and deeper levels a plain list, and a child
    ''' header's anchor gets class fly. Parent links must form a tree, since a chain leading back to
    ''' itself recurses without end. MenuID is spliced inside single quotes into the filter, so an
    ''' id containing a quote breaks the expression. A header with no children still emits an empty
    ''' list.
    ''' </summary>
    Public Shared Function CreateSubMenu(ByVal isLevel1 As Boolean, ByVal MenuAuthorization As DataTable, ByVal MenuID As String) As String
        Dim menu As String
        Dim dr As DataRow
        Dim rows() As DataRow = MenuAuthorization.Select("ParentMenuID = '" & MenuID & "'", "counter")
        menu = ""

        Dim lblStyle As String
        Dim stringUrl As String
        Dim imgUrl As String
        If isLevel1 Then
            menu = menu & "<ul class=""sub"">"
        Else
            menu = menu & "<ul>"
        End If
        For Each dr In rows

            stringUrl = IIf(CStr(dr("Url")) = "#" Or CStr(dr("Url")) = "", _
                    "", "href=""" & PageBase.UrlBase & "/secure/" & CStr(dr("Url")) & """").ToString.Trim
            lblStyle = IIf(CBool(dr("Line")), _
                    "style=""border-bottom-style:dotted;border-bottom-color:White;border-bottom-width:1px""", _
                    "").ToString.Trim

            imgUrl = IIf(CStr(dr("ImageUrl")) = "#" Or CStr(dr("ImageUrl")) = "", _
                    "", "<img src=""" & PageBase.UrlBase & "/" & CStr(dr("ImageUrl")) & """ alt="" border=""0"" align='absmiddle'/>&nbsp;").ToString.Trim

            If CStr(dr("HeaderDetail")).Trim = "H" Then
                menu = menu & "<li " & lblStyle & " > <a " & stringUrl & " class=""fly"" >" & imgUrl & CStr(dr("Caption")) & "</a>"
                menu = menu & CreateSubMenu(False, MenuAuthorization, CStr(dr("MenuID")).Trim)
                menu = menu & "</li>"

            Else
                menu = menu & "<li " & lblStyle & " > <a " & stringUrl & ">" & imgUrl & CStr(dr("Caption")) & "</a></li>"
            End If

        Next
        menu = menu & "</ul>"
        Return menu
    End Function
#End Region


#Region "Search List"
    ''' <summary>
    ''' Returns a javascript: URL that calls a client handler to open SearchList.aspx with the
    ''' search id and target control id, empty param and fvalue, a window named SL and the given
    ''' size, resize and scroll flags. With IsWithKeyCode the call goes to openWindowForSLKeyCode
    ''' with event.keyCode first, so it must sit on an event whose object has a keyCode. Values are
    ''' joined unencoded and must contain no single quotes or URL-reserved characters.
    ''' </summary>
    Public Shared Function JSOpenSearchListWind(ByVal SearchID As String, ByVal CtrlID As String, _
        Optional ByVal IsWithKeyCode As Boolean = False, _
        Optional ByVal _width As String = "650", _
        Optional ByVal _height As String = "450", _
        Optional ByVal _resizeble As String = "no", _
        Optional ByVal _scrollable As String = "yes") As String
        Dim js As String = ""
        If IsWithKeyCode Then
            js = "javascript:openWindowForSLKeyCode(event.keyCode,'" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                CtrlID & "&param=&fvalue=','" & CtrlID & _
                "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                "','" & _scrollable & "');"
        Else
            js = "javascript:openWindowForSL('" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                CtrlID & "&param=&fvalue=','" & CtrlID & _
                "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                "','" & _scrollable & "');"
        End If
        Return js
    End Function
    ''' <summary>
    ''' Same as JSOpenSearchListWind, but fvalue carries the trimmed FilterValue, fixed when the
    ''' script is built.
    ''' </summary>
    Public Shared Function JSOpenSearchListWindValue(ByVal SearchID As String, ByVal CtrlID As String, _
            ByVal FilterValue As String, _
            Optional ByVal IsWithKeyCode As Boolean = False, _
            Optional ByVal _width As String = "650", _
            Optional ByVal _height As String = "450", _
            Optional ByVal _resizeble As String = "no", _
            Optional ByVal _scrollable As String = "yes") As String
        Dim js As String = ""
        If IsWithKeyCode Then
            js = "javascript:openWindowForSLKeyCode(event.keyCode,'" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                CtrlID & "&param=&fvalue=" & FilterValue.Trim & "','" & CtrlID & _
                "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                "','" & _scrollable & "');"
        Else
            js = "javascript:openWindowForSL('" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                CtrlID & "&param=&fvalue=" & FilterValue.Trim & "','" & CtrlID & _
                "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                "','" & _scrollable & "');"
        End If
        Return js
    End Function
    ''' <summary>
    ''' CtrlIDParam lists client ids separated by semicolons, one for each stored parameter that
    ''' SearchList.GetParamSP returns for SearchID, matched by position; a different count throws.
    ''' </summary>
    Public Shared Function JSOpenSearchListWindWithParam(ByVal SearchID As String, ByVal CtrlID As String, _
        ByVal CtrlIDParam As String, _
        Optional ByVal IsWithKeyCode As Boolean = False, _
        Optional ByVal _width As String = "650", _
        Optional ByVal _height As String = "450", _
        Optional ByVal _resizeble As String = "no", _
        Optional ByVal _scrollable As String = "yes") As String



        Dim js As String = ""
        Dim strParam As String = ""
        ' An empty CtrlIDParam splits into one empty id, so it matches only a search with exactly
        ' one parameter.
        Dim arrayCtrlIDParam() As String = CtrlIDParam.Trim.Split(";"c)


        Dim ss As New SearchList
        ss.SearchID = SearchID.Trim
        Dim dt As New DataTable
        dt = ss.GetParamSP()
        ss = Nothing

        If (arrayCtrlIDParam.Length = dt.Rows.Count) Then

            For i As Integer = 0 To arrayCtrlIDParam.Length - 1
                ' Each pair appends PARAMETER_NAME, EqualSL and the control's value wrapped in
                ' QuoteSL, with nothing between pairs. The value is read by getElementById when
                ' the script runs in the browser, not here. For names P1 and P2 and ids a;b, the
                ' text reads P1, then [equ][quo], then the live value of a, then [quo], and
                ' continues straight into P2.
                strParam &= dt.Rows.Item(i).Item("PARAMETER_NAME").ToString & EqualSL & QuoteSL & "' + document.getElementById('" & _
                arrayCtrlIDParam(i).Trim & "').value + '" & QuoteSL
            Next

            If IsWithKeyCode Then
                js = "javascript:openWindowForSLKeyCode(event.keyCode,'" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                    CtrlID & "&param=" & strParam & "&fvalue=','" & CtrlID & _
                    "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                    "','" & _scrollable & "');"
            Else
                js = "javascript:openWindowForSL('" & PageBase.UrlBase & "/SearchList.aspx?cd=" & SearchID.Trim & "&ctrlID=" & _
                    CtrlID & "&param=" & strParam & "&fvalue=','" & CtrlID & _
                    "','SL','" & _width & "','" & _height & "','" & _resizeble & _
                    "','" & _scrollable & "');"
            End If
        Else
            Throw New Exception("CtrlID Param length does not match to Param length")
        End If


        dt.Dispose()
        dt = Nothing

        Return js
    End Function
#End Region


#End Region

End Class
End Namespace
