Imports System.Net

Public Class StartTests
    ''' <summary>
    ''' Signs in by posting the login form directly, as Site.SignIn does, so each test can check the
    ''' page the sign-in lands on.
    ''' </summary>
    Private Shared Function SignIn(site As Site, usr As String, pwd As String) As String
        site.Get("/UI_login.aspx")
        Return site.Submit(New Dictionary(Of String, String) From {{"TXTUsrId", usr}, {"TXTPwd", pwd}, {"BtnSignIn", "Sign in"}})
    End Function

    <Fact>
    Public Sub AdminSignsInToTheScreensOfTheRole()
        Dim site As New Site
        ' The page is decoded before the checks so that encoded characters in the menu match the
        ' plain text.
        Dim page = WebUtility.HtmlDecode(SignIn(site, "admin", "admin123"))
        Assert.EndsWith("/UI_MainMenu.aspx", New Uri(site.Url).AbsolutePath)
        Assert.Contains("Finance Accounting System", page)
        Assert.Contains("?MID=FAS101&SCR=", page)
        Assert.Contains(">Cash Receipt Voucher</a>", page)
        ' After signing out, asking for the menu again lands on the login page; Send follows the
        ' redirect, so Url shows where it ended.
        site.Get("/UI_MainMenu.aspx?SignOut=Y")
        site.Get("/UI_MainMenu.aspx")
        Assert.EndsWith("/UI_login.aspx", New Uri(site.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub AScreenOpenedAgainFromTheMenuStartsFresh()
        Dim site As New Site
        site.OpenFromMenu("GL Head Code View")
        ' The screen's address is kept so it can be asked for again after leaving it.
        Dim screen = site.Url
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", "GL100"}})
        Assert.Equal("Cash in Hand", site.Field("VLBHeadName"))
        ' Going through the main menu and back to the same address must clear both the key and the
        ' looked-up name.
        site.Get("/UI_MainMenu.aspx")
        site.Get(screen)
        Assert.Equal("", site.Field("TXTGLHeadId"))
        Assert.Equal("", site.Field("VLBHeadName"))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim site As New Site
        ' A wrong password leaves the session on the login page, and asking for the menu
        ' afterwards still sends it back there.
        Dim page = SignIn(site, "admin", "admin124")
        Assert.EndsWith("/UI_login.aspx", New Uri(site.Url).AbsolutePath)
        Assert.Contains("The user id or the password is wrong.", page)
        site.Get("/UI_MainMenu.aspx")
        Assert.EndsWith("/UI_login.aspx", New Uri(site.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub ClerkMenuLacksTheAdminOnlyScreen()
        Dim site As New Site
        Dim page = WebUtility.HtmlDecode(SignIn(site, "clerk", "clerk123"))
        Assert.EndsWith("/UI_MainMenu.aspx", New Uri(site.Url).AbsolutePath)
        ' The clerk's menu shows the user with its role and has no link to FAS101, which the
        ' admin's menu carries.
        Assert.Contains("clerk (CLERK)", page)
        Assert.DoesNotContain("MID=FAS101", page)
    End Sub
End Class
