''' <summary>
''' Checks the branch dictionary view page, whose records are keyed by BranchID and LanguageID
''' together. A full key shows the record with user names and dates, plus print, list, edit and
''' delete links that carry both key parts. A missing key part or an unknown pair sends the visitor
''' to the list, and the error appears on the next page shown. The print export drops every link and
''' script. Signing in after a login redirect returns to the view that was asked for, and there a
''' user without view permission is sent to the list.
''' </summary>
Public Class CompanyBranchDictionaryviewTests

    <Fact>
    Public Sub ShowsTheRecordWithUserNamesAndDates()
        Dim html As String = Site.SignedIn().Page("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=1")
        For Each value As String In {"<div>Head Office</div>", "<div>12 Harbour Road</div>", "<div>Site Administrator</div>", "<div>05/01/2026 08:30:00</div>", "<div>Staff Member</div>", "<div>10/02/2026 17:45:00</div>"}
            Assert.Contains(value, html)
        Next
        Assert.Contains("CompanyBranchDictionaryview.aspx?export=print&BranchID=1&LanguageID=1", html)
        Assert.Contains("href=""CompanyBranchDictionarylist.aspx""", html)
        Assert.Contains("CompanyBranchDictionaryedit.aspx?BranchID=1&LanguageID=1", html)
        Assert.Contains("CompanyBranchDictionarydelete.aspx?BranchID=1&LanguageID=1", html)
    End Sub

    <Fact>
    Public Sub NoKeyOrUnknownKeyReturnsToTheListWithTheMessageKept()
        Dim visitor As Site = Site.SignedIn()
        ' Only BranchID is given, so the key is incomplete; the next request uses a language that
        ' branch 1 does not have.
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionaryview.aspx?BranchID=1")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=9")))
        ' This pair exists, yet the page still shows the message left by the failed views.
        Dim html As String = visitor.Page("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=2")
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", html)
    End Sub

    <Fact>
    Public Sub PrinterFriendlyLeavesOutLinksAndScripts()
        Dim html As String = Site.SignedIn().Page("CompanyBranchDictionaryview.aspx?export=print&BranchID=1&LanguageID=2")
        Assert.Contains("<div>Siege</div>", html)
        Assert.DoesNotContain("Printer Friendly", html)
        Assert.DoesNotContain("Back to List", html)
        Assert.DoesNotContain("<a ", html)
        Assert.DoesNotContain("<script", html)
    End Sub

    <Fact>
    Public Sub SignInFirstAndWithoutViewPermissionBackToTheList()
        Dim visitor As New Site
        Assert.Equal("login.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=1")))
        Dim response As HttpResponseMessage = visitor.Post("login.aspx", "username", "staff", "password", "staff123")
        ' The login answer redirects to the page first asked for, so that address was kept across
        ' the sign-in.
        Assert.Equal("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=1", Site.RedirectedTo(response))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=1")))
    End Sub
End Class
