''' <summary>
''' Checks the login page through fresh Site visitors. A page asked for while signed out sends the
''' visitor to login.aspx, and a good sign-in comes back to that page with its query. A wrong
''' password keeps the visitor signed out. The remember-me cookie is set only when rememberme is
''' posted, and it signs in a separate visitor by itself, while a made-up value is refused.
''' </summary>
Public Class SignInTests

    <Fact>
    Public Sub SignInReturnsToThePageAskedFor()
        Dim visitor As New Site
        Assert.Equal("login.aspx", Site.RedirectedTo(visitor.Get("ClientContactlist.aspx?start=21")))
        Dim response As HttpResponseMessage = visitor.Post("login.aspx", "username", "admin", "password", "admin123")
        Assert.Equal("ClientContactlist.aspx?start=21", Site.RedirectedTo(response))
        ' With start=21 and 45 seeded contacts, the page shows records 21 to 40, so the query
        ' survived the round trip.
        Assert.Contains("Record&nbsp;21&nbsp;to&nbsp;40&nbsp;of&nbsp;45", visitor.Page("ClientContactlist.aspx?start=21"))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim visitor As New Site
        Dim html As String = visitor.Post("login.aspx", "username", "admin", "password", "wrong").Content.ReadAsStringAsync().Result
        Assert.Contains("Incorrect user ID or password", html)
        ' The refused form keeps the user name that was typed.
        Assert.Contains("value=""admin""", html)
        Assert.Equal("login.aspx", Site.RedirectedTo(visitor.Get("ClientContactlist.aspx")))
    End Sub

    <Fact>
    Public Sub WithoutRememberMeNoCookieIsLeft()
        Dim visitor As Site = Site.SignedIn()
        ' Signing in without rememberme must leave no Travel_System_Centralized cookie in the
        ' container.
        Assert.Null(visitor.Cookies.GetCookies(New Uri(Site.BaseUrl))("Travel_System_Centralized"))
    End Sub

    <Fact>
    Public Sub RememberMeCookieSignsInANewSession()
        Dim first As New Site
        first.Post("login.aspx", "username", "staff", "password", "staff123", "rememberme", "a")
        Dim cookie As Cookie = first.Cookies.GetCookies(New Uri(Site.BaseUrl))("Travel_System_Centralized")
        Assert.NotNull(cookie)
        Dim second As New Site
        ' Only the name and value are copied into a new visitor's empty container, so the second
        ' visitor has no session and is signed in by this cookie alone.
        second.Cookies.Add(New Uri(Site.BaseUrl), New Cookie(cookie.Name, cookie.Value))
        Assert.Contains("contact01@example.com", second.Page("ClientContactlist.aspx"))
        Dim forged As New Site
        ' A value under the same name that the site never issued must send the visitor to login.
        forged.Cookies.Add(New Uri(Site.BaseUrl), New Cookie(cookie.Name, "0123456789ABCDEF"))
        Assert.Equal("login.aspx", Site.RedirectedTo(forged.Get("ClientContactlist.aspx")))
    End Sub
End Class
