Imports System.Text.RegularExpressions

Public Class ClientContactListTests

    ' The row of a contact
    Private Shared Function Row(html As String, contact As String) As String
        ' The match starts at a row carrying ew_MouseOver, and the negative lookahead stops it
        ' from crossing another <tr before the contact. It then runs lazily to the first </tr>, so
        ' it returns only the row holding that contact, or an empty string if no row does.
        Return Regex.Match(html, "<tr[^>]*ew_MouseOver(?:(?!<tr).)*?" & contact & ".*?</tr>", RegexOptions.Singleline).Value
    End Function

    ' The Contact column of the page's rows, in order
    Private Shared Function Contacts(html As String) As List(Of String)
        ' Counts are taken as rows, so each page is assumed to show one address per contact.
        Return Regex.Matches(html, "contact\d\d@example\.com").Select(Function(m) m.Value).ToList()
    End Function

    <Fact>
    Public Sub FirstPageShowsLookedUpNamesAndTheCount()
        Dim html As String = Site.SignedIn().Page("ClientContactlist.aspx")
        ' 45 contacts at 20 a page make the first page records 1 to 20.
        Assert.Contains("Record&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;45", html)
        Assert.Equal(20, Contacts(html).Count)
        ' contact01: company 2, application 1, client 2, type 2, active, created 2026-03-02 09:01
        Dim row As String = ClientContactListTests.Row(html, "contact01@example.com")
        For Each value As String In {"Sunrise Tours", "Booking Portal", "Bob Green", "Phone", "02/03/2026 09:01:00", " checked "}
            Assert.Contains(value, row)
        Next
        ' The row's links carry ClientContactID=1, the key of contact01.
        Assert.Contains("ClientContactview.aspx?ClientContactID=1", row)
        Assert.Contains("ClientContactedit.aspx?ClientContactID=1", row)
        Assert.Contains("ClientContactdelete.aspx?ClientContactID=1", row)
        Assert.Contains("ClientContactadd.aspx", html)
        Assert.Contains("Printer Friendly", html)
    End Sub

    <Fact>
    Public Sub EmptyLookupShowsNothing()
        ' start=41 opens the last page, where contact45 has a lookup that finds no value.
        Dim html As String = Site.SignedIn().Page("ClientContactlist.aspx?start=41")
        Dim row As String = ClientContactListTests.Row(html, "contact45@example.com")
        Assert.DoesNotContain("Email", row)
        Assert.DoesNotContain("Phone", row)
        ' An empty lookup leaves a div holding only a non-breaking space rather than a label.
        Assert.Contains("<div>&nbsp;</div>", row)
    End Sub

    <Fact>
    Public Sub PagingByStartPageNumberAndRecordsPerPage()
        Dim visitor As Site = Site.SignedIn()
        ' start=27 is moved to the first record of its page: at 20 a page, record 27 falls on page
        ' 2, which shows 21 to 40.
        Assert.Contains("Record&nbsp;21&nbsp;to&nbsp;40&nbsp;of&nbsp;45", visitor.Page("ClientContactlist.aspx?start=27"))
        ' pageno=9 is past the third and last page, so the last page, 41 to 45, is shown.
        Assert.Contains("Record&nbsp;41&nbsp;to&nbsp;45&nbsp;of&nbsp;45", visitor.Page("ClientContactlist.aspx?pageno=9"))
        ' The start position is kept in the session
        Assert.Equal("contact41@example.com", Contacts(visitor.Page("ClientContactlist.aspx")).First())
        ' RecPerPage=all puts all 45 records on one page.
        Dim html As String = visitor.Page("ClientContactlist.aspx?RecPerPage=all")
        Assert.Contains("Record&nbsp;1&nbsp;to&nbsp;45&nbsp;of&nbsp;45", html)
        Assert.Equal(45, Contacts(html).Count)
        html = visitor.Page("ClientContactlist.aspx?RecPerPage=50")
        Assert.Contains("<option value=""50"" selected=""selected"">", html)
        ' A page size that is not a number falls back to 20 and shows the first page again.
        html = visitor.Page("ClientContactlist.aspx?RecPerPage=abc")
        Assert.Contains("Record&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;45", html)
        Assert.Contains("<option value=""20"" selected=""selected"">", html)
    End Sub

    <Fact>
    Public Sub SortByColumnThenResetSort()
        Dim visitor As Site = Site.SignedIn()
        ' Sorting Contact descending puts contact45 first and marks the header with the down
        ' arrow.
        Dim html As String = visitor.Page("ClientContactlist.aspx?order=Contact&ordertype=DESC")
        Assert.Equal("contact45@example.com", Contacts(html).First())
        Assert.Contains("sortdown.gif", html)
        ' The header now offers the other direction, and the order is kept in the session
        Assert.Contains("ClientContactlist.aspx?order=Contact&ordertype=ASC", html)
        Assert.Equal("contact45@example.com", Contacts(visitor.Page("ClientContactlist.aspx")).First())
        ' resetsort drops the kept order, so the default order returns with contact01 first and no
        ' arrow.
        html = visitor.Page("ClientContactlist.aspx?cmd=resetsort")
        Assert.Equal("contact01@example.com", Contacts(html).First())
        Assert.DoesNotContain("sortdown.gif", html)
    End Sub

    <Fact>
    Public Sub PrinterFriendlyLeavesOutLinksAndPager()
        ' Every record, on one page
        Dim html As String = Site.SignedIn().Page("ClientContactlist.aspx?export=print")
        ' All 45 rows appear although a normal page shows 20, while the pager, the action links,
        ' the script and the sort handlers are all left out.
        Assert.Equal(45, Contacts(html).Count)
        Assert.DoesNotContain("Printer Friendly", html)
        Assert.DoesNotContain("ewpagerform", html)
        Assert.DoesNotContain("ClientContactedit.aspx", html)
        Assert.DoesNotContain("ew.js", html)
        Assert.DoesNotContain("ew_Sort", html)
    End Sub

    <Fact>
    Public Sub StaffSeesNoAddEditOrDeleteLinks()
        ' Staff still get the first page and the view links; only the add, edit and delete links
        ' are hidden.
        Dim html As String = Site.SignedIn("staff", "staff123").Page("ClientContactlist.aspx")
        Assert.Equal(20, Contacts(html).Count)
        Assert.Contains("ClientContactview.aspx?ClientContactID=1", html)
        Assert.DoesNotContain("ClientContactadd.aspx", html)
        Assert.DoesNotContain("ClientContactedit.aspx", html)
        Assert.DoesNotContain("ClientContactdelete.aspx", html)
    End Sub
End Class
