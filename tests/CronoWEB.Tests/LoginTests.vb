''' <summary>
''' Checks login over HTTP with SiteClient. A known shop user lands on Default.aspx showing the
''' English texts, the reports link and a four-part version number. A wrong password or an unknown
''' user stays on Login.aspx and sees the Italian text 20000001, because no browser language is
''' sent. An anonymous request for a protected page is sent to the login page with a ReturnUrl, and
''' logging in again after the session ends lands back on the members page that was requested.
''' </summary>
Public Class LoginTests
    <Fact>
    Public Sub UserLogsInToTheHomePageInTheirLanguage()
        Dim c = SiteClient.LoggedIn("shopuser", "shop")
        Assert.EndsWith("/Default.aspx", c.Url)
        Assert.Contains(LocText(10000085, TPBase.Enumerati.CodLingua.Inglese), c.Html)
        Assert.Contains(LocText(10000084, TPBase.Enumerati.CodLingua.Inglese), c.Html)
        Assert.Contains("Protected/Reports.aspx", c.Html)
        Assert.Matches("Crono WEB \(\d+\.\d+\.\d+\.\d+\)", c.Html)
    End Sub

    <Theory>
    <InlineData("admin", "wrong")>
    <InlineData("nobody", "admin")>
    Public Sub WrongPasswordOrUnknownUserShowsTheErrorAndStays(ByVal User As String, ByVal Password As String)
        Dim c = SiteClient.LoggedIn(User, Password)
        Assert.Contains("Login.aspx", c.Url)
        ' The login page speaks the browser's language: Italian when it names none.
        Assert.Contains(LocText(20000001, TPBase.Enumerati.CodLingua.Italiano), c.Html)
    End Sub

    <Fact>
    Public Sub ProtectedPageLeadsToLoginWhenNotLoggedIn()
        Dim c As New SiteClient
        c.Get("Protected/LoyaltyClienti.aspx")
        Assert.Contains("Login.aspx?ReturnUrl=", c.Url)
    End Sub

    <Fact>
    Public Sub ExpiredSessionLeadsBackToTheMembersPageAfterLogin()
        Dim c = SiteClient.LoggedIn("admin", "admin")
        c.EndSession()
        c.Get("Protected/LoyaltyClienti.aspx")
        c.Click("rbConferma", "txtUserName", "admin", "txtUserPwd", "admin")
        Assert.EndsWith("/Protected/LoyaltyClienti.aspx", c.Url)
    End Sub
End Class
