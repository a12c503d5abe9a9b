Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Drives pages of the running site (scripts/start.sh) as a browser does: keeps the cookies (the
''' session) and posts a page's form back with its hidden state and the given fields.
''' </summary>
Public Class WebPage
    ''' <summary>The site of scripts/start.sh (port 8080 unless DRAVANIX_HTTP_PORT says otherwise).</summary>
    Public Shared ReadOnly Site As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("DRAVANIX_HTTP_PORT"), "8080")
    Private ReadOnly _cookies As New CookieContainer()

    Public Property Url As String
    Public Property Html As String
    Public Property Status As HttpStatusCode

    ''' <summary>GETs a page, e.g. Open("/Web/Login.aspx").</summary>
    Public Function Open(ByVal path As String) As String
        Return Send(Site & path, Nothing)
    End Function

    ''' <summary>A browser that has logged in with the user ID (Web/Login.aspx).</summary>
    Public Shared Function LogIn(Optional ByVal userID As String = "admin") As WebPage
        Dim page As New WebPage()
        page.Open("/Web/Login.aspx")
        page.PostBack("txtUserID", userID, "btnLogin", "Login")
        Return page
    End Function

    ''' <summary>The stock of an item in a warehouse (its first location) as Informasi Item shows it; 0 when
    ''' it shows none.</summary>
    Public Shared Function Stock(ByVal item As String, ByVal gudang As String) As Double
        Dim page As WebPage = LogIn()
        page.Open("/Web/secure/transaksi/Farmasi/Informasi/InformasiItem/InformasiItem.aspx")
        page.Submit("txtKdGudangA", gudang, "txtKdGudangB", gudang, "txtKdBarangA", item, "txtKdBarangB", item, "btnQuery", "Tampilkan")
        Dim m As Match = Regex.Match(page.Html, ">" & gudang & "</td><td>[^<]*</td><td>" & item & "</td><td>[^<]*</td><td>[^<]*</td><td>([^<]*)<")
        Return If(m.Success, Double.Parse(m.Groups(1).Value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture), 0)
    End Function

    ''' <summary>The value of the form field <paramref name="name"/> as the page shows it.</summary>
    Public Function Field(ByVal name As String) As String
        Dim tag As String = Regex.Match(Html, "<input[^>]*\sname=""" & Regex.Escape(name) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\svalue=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>Posts the form back as a browser does: every enabled field as the page shows it (text and
    ''' hidden inputs, ticked boxes and radio buttons, the chosen option of each list, text areas), with
    ''' the given name/value pairs added or put in their place.</summary>
    Public Function Submit(ByVal ParamArray nameValues() As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = Regex.Match(m.Value, "\sname=""([^""]*)""").Groups(1).Value
            Dim type As String = Regex.Match(m.Value, "\stype=""([^""]*)""").Groups(1).Value.ToLowerInvariant()
            If name = "" OrElse name.StartsWith("__VIEWSTATE") OrElse name = "__EVENTVALIDATION" OrElse Regex.IsMatch(m.Value, "\sdisabled\b") Then Continue For
            If type = "submit" OrElse type = "image" OrElse type = "button" OrElse type = "reset" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(m.Value, "\schecked\b") Then Continue For
            Dim value As Match = Regex.Match(m.Value, "\svalue=""([^""]*)""")
            fields(name) = If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), If(type = "checkbox" OrElse type = "radio", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim name As String = Regex.Match(m.Groups(1).Value, "\sname=""([^""]*)""").Groups(1).Value
            Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success Then chosen = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If name = "" OrElse Regex.IsMatch(m.Groups(1).Value, "\sdisabled\b") OrElse Not chosen.Success Then Continue For
            fields(name) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea([^>]*)>(.*?)</textarea>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim name As String = Regex.Match(m.Groups(1).Value, "\sname=""([^""]*)""").Groups(1).Value
            If name <> "" AndAlso Not Regex.IsMatch(m.Groups(1).Value, "\sdisabled\b") Then fields(name) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            fields(nameValues(i)) = nameValues(i + 1)
        Next
        Dim all As New List(Of String)
        For Each kv As KeyValuePair(Of String, String) In fields
            all.Add(kv.Key) : all.Add(kv.Value)
        Next
        Return PostBack(all.ToArray())
    End Function

    ''' <summary>Posts the current form back: PostBack("txtUser", "admin", "btnLogin", "Login").</summary>
    Public Function PostBack(ByVal ParamArray nameValues() As String) As String
        Dim body As New StringBuilder()
        For Each name As String In New String() {"__VIEWSTATE", "__EVENTVALIDATION", "__VIEWSTATEGENERATOR"}
            Dim m As Match = Regex.Match(Html, "name=""" & name & """[^>]*value=""([^""]*)""")
            If m.Success Then Add(body, name, WebUtility.HtmlDecode(m.Groups(1).Value))
        Next
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            Add(body, nameValues(i), nameValues(i + 1))
        Next
        Dim action As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Dim target As String = Url
        If action.Success Then target = New Uri(New Uri(Url), WebUtility.HtmlDecode(action.Groups(1).Value)).ToString()
        Return Send(target, body.ToString())
    End Function

    Private Shared Sub Add(ByVal body As StringBuilder, ByVal name As String, ByVal value As String)
        If body.Length > 0 Then body.Append("&"c)
        body.Append(WebUtility.UrlEncode(name)).Append("="c).Append(WebUtility.UrlEncode(value))
    End Sub

    Private Function Send(ByVal target As String, ByVal body As String) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        request.CookieContainer = _cookies
        request.Timeout = 300000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            Using s = request.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse) ' error pages (e.g. ACCESS DENIED) are read too
        End Try
        Using response
            Status = response.StatusCode
            Url = response.ResponseUri.ToString()
            Using reader As New IO.StreamReader(response.GetResponseStream())
                Html = reader.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function
End Class
