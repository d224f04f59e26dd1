Imports System.Text.RegularExpressions

Public Class ViewPagesTests

    ''' <summary>
    ''' Both pages take the key at the end of the query, so tests append an ID, add
    ''' &amp;export=print after it, or split on "?" to get the bare page.
    ''' </summary>
    Private Const Archive As String = "CompanyApplicationServices_Archiveview.aspx?ID="
    Private Const Service As String = "ApplicationServicesview.aspx?ApplicationServiceID="

    ' The value cell of a field's row
    Private Shared Function Cell(html As String, fld As String) As String
        ' Finds the row whose id is exactly r_ plus the field name, since the closing quote is
        ' part of the pattern, and returns the trimmed inner HTML of the first td after it.
        ' Singleline lets .*? cross line breaks, and the lazy quantifiers stop at the first td. A
        ' missing row gives an empty string, so a check fails instead of throwing. For example, a
        ' Price row holding <td> <div>99.75</div> </td> gives <div>99.75</div>.
        Return Regex.Match(html, "<tr id=""r_" & fld & """.*?<td>\s*(.*?)\s*</td>", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub ArchiveEntryShowsLookedUpNamesAndFormats()
        Dim html As String = Site.SignedIn().Page(Archive & "1")
        ' Each pair is a field name and the exact cell HTML expected. Lookups show names instead
        ' of ids, dates put the day first (31/12), and the audit fields show user names and times
        ' with seconds.
        For Each pair As String() In {({"CompanyID", "<div>Blue Sky Travel</div>"}), ({"ApplicationID", "<div>Mobile App</div>"}),
                ({"ApplicationServiceID", "<div>Hotel Booking</div>"}), ({"FromDate", "<div>05/01/2026</div>"}), ({"ToDate", "<div>31/12/2026</div>"}),
                ({"Price", "<div>99.75</div>"}), ({"CurrencyID", "<div>Euro</div>"}), ({"PayDate", "<div>10/01/2026</div>"}),
                ({"UserID_Add", "<div>Site Administrator</div>"}), ({"Date_Add", "<div>05/01/2026 08:30:00</div>"}),
                ({"UserID_Edit", "<div>Staff Member</div>"}), ({"Date_Edit", "<div>01/02/2026 17:45:10</div>"}), ({"Action", "<div>Update</div>"})}
            Assert.Equal(pair(1), Cell(html, pair(0)))
        Next
        ' Flag fields render as radio buttons: IsActive has Y checked, and IsPaid's N has no
        ' checked attribute before its onclick.
        Assert.Contains("value=""Y"" checked", Cell(html, "IsActive"))
        Assert.Contains("value=""N"" onclick", Cell(html, "IsPaid"))
        ' Record 1's email cell has no link.
        Assert.DoesNotContain("<a", Cell(html, "zEmail"))
        Assert.Contains("<a href=""CompanyApplicationServices_Archivelist.aspx"">Back to List</a>", html)
        ' Only the printer-friendly link carries export=, and its URL puts export before the key.
        Assert.Single(Regex.Matches(html, "export="))
        Assert.Contains("<a href=""CompanyApplicationServices_Archiveview.aspx?export=print&ID=1"">Printer Friendly</a>", html)
    End Sub

    <Fact>
    Public Sub ApplicationServiceShowsLookedUpNameAndPermittedLinks()
        Dim html As String = Site.SignedIn().Page(Service & "1")
        Assert.Equal("<div>Mobile App</div>", Cell(html, "ApplicationID"))
        Assert.Equal("<div>Hotel Booking</div>", Cell(html, "ServiceName"))
        Assert.Equal("<div>Book hotel rooms from the app</div>", Cell(html, "ServiceDescription"))
        ' The normal view includes its client page object script.
        Assert.Contains("var ApplicationServices_view = new ew_Page(""ApplicationServices_view"");", html)
        For Each link As String In {"ApplicationServiceslist.aspx"">Back to List", "ApplicationServicesadd.aspx"">Add",
                "ApplicationServicesedit.aspx?ApplicationServiceID=1"">Edit", "ApplicationServicesdelete.aspx?ApplicationServiceID=1"">Delete",
                "ApplicationServicesview.aspx?export=print&ApplicationServiceID=1"">Printer Friendly"}
            ' Admin sees every action link, each closed straight after its label.
            Assert.Contains("<a href=""" & link & "</a>", html)
        Next
        Assert.Single(Regex.Matches(html, "export="))
    End Sub

    <Fact>
    Public Sub SignedOutVisitorSignsInAndComesBack()
        ' A fresh visitor for each path, so the page remembered for after sign-in is that path,
        ' query included.
        For Each path As String In {Archive & "1", Service & "2"}
            Dim visitor As New Site
            Assert.Equal("login.aspx", Site.RedirectedTo(visitor.Get(path)))
            Assert.Equal(path, Site.RedirectedTo(visitor.Post("login.aspx", "username", "admin", "password", "admin123")))
        Next
    End Sub

    <Fact>
    Public Sub NoKeyOrUnknownKeyReturnsToListWithTheMessageKept()
        ' Each entry holds the page prefix, its list page, and an existing key used to read the
        ' kept message.
        For Each pair As String() In {({Archive, "CompanyApplicationServices_Archivelist.aspx", "1"}), ({Service, "ApplicationServiceslist.aspx", "2"})}
            Dim visitor As Site = Site.SignedIn()
            ' Splitting off the query asks for the page with no key at all.
            Assert.Equal(pair(1), Site.RedirectedTo(visitor.Get(pair(0).Split("?"c)(0))))
            Assert.Equal(pair(1), Site.RedirectedTo(visitor.Get(pair(0) & "999")))
            ' The message is kept for the next page that shows messages, once
            Assert.Single(Regex.Matches(visitor.Page(pair(0) & pair(2)), "<p class=""ewErrorMessage"">No records found</p>"))
            ' Reading the same record again shows no message, because the read before used it up.
            Assert.DoesNotContain("No records found", visitor.Page(pair(0) & pair(2)))
        Next
    End Sub

    <Fact>
    Public Sub PrinterFriendlyHasNoExportOrActionLinks()
        Dim visitor As Site = Site.SignedIn()
        For Each path As String In {Archive & "2", Service & "1"}
            ' Appending &export=print after the key asks for the print version of the same record.
            Dim html As String = visitor.Page(path & "&export=print")
            Assert.DoesNotContain("Printer Friendly", html)
            Assert.DoesNotContain("Back to List", html)
            Assert.DoesNotContain("edit.aspx", html)
            Assert.DoesNotContain("ew.js", html)
            ' The print page leaves out the navigation, export and action links, and has no ew.js
            ' or ValidateRequired text.
            Assert.DoesNotContain("ValidateRequired", html)
        Next
        ' Field values are still rendered in print mode.
        Assert.Equal("<div>Hotel Booking</div>", Cell(visitor.Page(Service & "1&export=print"), "ServiceName"))
        ' The printed page's email link is a full mail address
        Assert.Contains("<a href=""mailto:archive@sunrise.example"" target=""_blank"">", visitor.Page(Archive & "2&export=print"))
    End Sub

    <Fact>
    Public Sub UserWithoutViewPermissionIsSentToTheList()
        ' The staff user can sign in but may not view either table, so both pages redirect to
        ' their lists.
        Dim visitor As Site = Site.SignedIn("staff", "staff123")
        Assert.Equal("CompanyApplicationServices_Archivelist.aspx", Site.RedirectedTo(visitor.Get(Archive & "1")))
        Assert.Equal("ApplicationServiceslist.aspx", Site.RedirectedTo(visitor.Get(Service & "1")))
    End Sub

    <Fact>
    Public Sub EmptyLookupsShowNothing()
        Dim visitor As Site = Site.SignedIn()
        ' Archive record 2 has empty lookups, date and price, and each of those cells must render
        ' as an empty div.
        Dim html As String = visitor.Page(Archive & "2")
        For Each fld As String In {"CompanyID", "ApplicationID", "ApplicationServiceID", "CurrencyID", "UserID_Add", "UserID_Edit", "FromDate", "Price"}
            Assert.Equal("<div></div>", Cell(html, fld))
        Next
        ' Unlike record 1, this record's email renders as a mailto link that opens in a new
        ' window, with the address as its text.
        Assert.Contains("<a href=""mailto:archive@sunrise.example"" target=""_blank"">archive@sunrise.example</a>", Cell(html, "zEmail"))
        ' Service 3 has no application, so its lookup cell is empty too.
        Assert.Equal("<div></div>", Cell(visitor.Page(Service & "3"), "ApplicationID"))
    End Sub
End Class
