' A visitor of the running site (SITE_URL, default http://127.0.0.1:8080/Admin/), with its own
' cookies and so its own session
Public Class Site
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/Admin/")
    Public ReadOnly Cookies As New CookieContainer
    Private ReadOnly Client As HttpClient

    Public Sub New()
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(BaseUrl)}
    End Sub

    ' A visitor signed in as a seeded user
    Public Shared Function SignedIn(Optional user As String = "admin", Optional password As String = "admin123") As Site
        Dim visitor As New Site
        Assert.Equal(HttpStatusCode.Found, visitor.Post("login.aspx", "username", user, "password", password).StatusCode)
        Return visitor
    End Function

    Public Function [Get](path As String) As HttpResponseMessage
        Return Client.GetAsync(path).Result
    End Function

    ' Post name, value pairs as a form
    Public Function Post(path As String, ParamArray pairs() As String) As HttpResponseMessage
        Dim values As New List(Of KeyValuePair(Of String, String))
        For i As Integer = 0 To pairs.Length - 1 Step 2
            values.Add(New KeyValuePair(Of String, String)(pairs(i), pairs(i + 1)))
        Next
        Return Client.PostAsync(path, New FormUrlEncodedContent(values)).Result
    End Function

    ' The page's HTML, which must come with status 200
    Public Function Page(path As String) As String
        Dim response As HttpResponseMessage = [Get](path)
        Dim html As String = response.Content.ReadAsStringAsync().Result
        Assert.True(response.StatusCode = HttpStatusCode.OK, path & ": " & response.StatusCode.ToString() & " " & html)
        Return html
    End Function

    ' Where a response redirects to, relative to the site's folder
    Public Shared Function RedirectedTo(response As HttpResponseMessage) As String
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Return New Uri(New Uri(BaseUrl), response.Headers.Location).PathAndQuery.Replace(New Uri(BaseUrl).AbsolutePath, "")
    End Function
End Class
