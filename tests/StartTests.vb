Imports Xunit

''' <summary>
''' The start of the program: the login page keeps a known user, Main.aspx shows the menu of
''' the user's group, and the page access check refuses a page outside the group's rights.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub KnownUserOpensMainWithTheMenuOfTheGroup()
        Dim page As WebPage = WebPage.LogIn("admin")
        Assert.EndsWith("/Web/Main.aspx", page.Url)
        Assert.Contains("href=""/Web/secure/master/GudangLokasi/gudang.aspx""", page.Html)
        Assert.Contains("Gudang dan Lokasi", page.Html)
    End Sub

    <Fact>
    Public Sub UnknownOrEmptyUserIDIsRefused()
        Assert.Contains("User ID nobody tidak dikenal.", WebPage.LogIn("nobody").Html)
        Assert.Contains("User ID harus diisi.", WebPage.LogIn("  ").Html)
    End Sub

    <Fact>
    Public Sub PageOutsideTheGroupsRightsIsRefused()
        Dim page As WebPage = WebPage.LogIn("kasir")
        Assert.DoesNotContain("gudang.aspx", page.Html)
        page.Open("/Web/secure/master/GudangLokasi/gudang.aspx")
        Assert.Contains("ACCESS DENIED", page.Html)
    End Sub

    <Fact>
    Public Sub VisitorWhoIsNotLoggedOnIsSentToTheLoginPage()
        Dim page As New WebPage()
        page.Open("/Web/Main.aspx")
        Assert.EndsWith("/Web/Login.aspx", page.Url)
    End Sub
End Class
