''' <summary>
''' Drives the FAQ and user-log edit pages through signed-in Site visitors. Each test reads an edit
''' page, posts a form as a flat name, value list, and then reads the page again to see what was
''' stored or shown again. A save counts as done when the post redirects to the list page and the
''' next read shows "Update succeeded". Several tests overwrite seeded records, so their expected
''' values hold only against the seed data and what these posts leave behind.
''' </summary>
Public Class EditPagesTests

    ' Post a company FAQ form with the given values after the key
    Private Shared Function PostFAQ(visitor As Site, id As String, ParamArray pairs() As String) As HttpResponseMessage
        ' The fixed prefix names the table, asks for an update with a_edit U and carries the key,
        ' and the caller's pairs are appended after it. A field left out of pairs is absent from
        ' the form, which is how an unticked checkbox is sent.
        Return visitor.Post("CompanyFAQedit.aspx", {"t", "CompanyFAQ", "a_edit", "U", "x_FAQID", id}.Concat(pairs).ToArray())
    End Function

    <Fact>
    Public Sub CompanyFAQIsLoadedAndSaved()
        Dim visitor As Site = Site.SignedIn()
        ' Before saving, record 1 must show its seeded question, company 1 selected and
        ' application 2 offered as a checkbox.
        Dim html As String = visitor.Page("CompanyFAQedit.aspx?FAQID=1")
        Assert.Contains("value=""How do I book a trip?""", html)
        Assert.Contains("<option value=""1"" selected=""selected"">", html)
        Assert.Contains("value=""2"" />Mobile App", html)
        ' x_ApplicationIDs is posted twice, once per ticked application, as a browser sends a
        ' checkbox group with several values.
        Dim response As HttpResponseMessage = PostFAQ(visitor, "1", "x_CompanyID", "2", "x_FAQName_Unused", "Booking a trip", "x_Sort", "5", "x_Show", "1", "x_ApplicationIDs", "1", "x_ApplicationIDs", "2")
        Assert.Equal("CompanyFAQlist.aspx", Site.RedirectedTo(response))
        html = visitor.Page("CompanyFAQedit.aspx?FAQID=1")
        ' The re-read page shows the success message and echoes every posted value: company 2
        ' selected, sort 5, Show ticked and both application boxes checked.
        For Each value As String In {"Update succeeded", "<option value=""2"" selected=""selected"">", "value=""Booking a trip""", "id=""x_Sort"" size=""30"" value=""5""",
                                     "id=""x_Show"" value=""1"" checked=""checked""", "value=""1"" checked=""checked"" />Booking Portal", "value=""2"" checked=""checked"" />Mobile App"}
            Assert.Contains(value, html)
        Next
    End Sub

    <Fact>
    Public Sub LogUsersEntryIsLoadedAndSaved()
        Dim visitor As Site = Site.SignedIn()
        Dim html As String = visitor.Page("LogUsersedit.aspx?Id=1")
        ' The seeded entry shows its time with slashes, and its user field sits inside a textarea.
        Assert.Contains("value=""2026/03/01 09:00:00""", html)
        Assert.Contains(">old@example.com</textarea>", html)
        ' The user value holds quotes and an ampersand, so the re-read page can be checked for
        ' HTML encoding.
        Dim response As HttpResponseMessage = visitor.Post("LogUsersedit.aspx", "t", "LogUsers", "a_edit", "U", "x_Id", "1", "x_DateTime", "2026/04/05 11:22:33",
            "x_Script", "a.aspx", "x_User", "Ann ""A"" & co", "x_Action", "D", "x_zTable", "T1", "x_zField", "F1", "x_KeyValue", "K1", "x_OldValue", "O1", "x_NewValue", "N1")
        Assert.Equal("LogUserslist.aspx", Site.RedirectedTo(response))
        html = visitor.Page("LogUsersedit.aspx?Id=1")
        ' <div>1</div> is the key shown as plain text. The user name must come back as &quot; and
        ' &amp;, and the key, old and new values come back inside textareas.
        For Each value As String In {"Update succeeded", "<div>1</div>", "value=""2026/04/05 11:22:33""", "value=""a.aspx""", "value=""Ann &quot;A&quot; &amp; co""", "value=""D""",
                                     "value=""T1""", "value=""F1""", ">K1</textarea>", ">O1</textarea>", ">N1</textarea>"}
            Assert.Contains(value, html)
        Next
    End Sub

    <Fact>
    Public Sub FailedServerCheckKeepsTheEnteredValues()
        Dim visitor As Site = Site.SignedIn()
        ' Sort "abc" and no x_ApplicationIDs fail the server check, so the response is the form
        ' itself rather than a redirect, and its body is read directly.
        Dim html As String = PostFAQ(visitor, "2", "x_CompanyID", "2", "x_FAQName_Unused", "Not saved", "x_Sort", "abc").Content.ReadAsStringAsync().Result
        ' Both errors come in one message joined by <br />, with the missing applications first.
        Assert.Contains("Please enter required field - Applications<br />Incorrect integer value", html)
        Assert.Contains("<option value=""2"" selected=""selected"">", html)
        Assert.Contains("value=""Not saved""", html)
        Assert.Contains("value=""abc""", html)
        ' Show was not posted, so its box renders unticked, and no application box is checked.
        Assert.Contains("id=""x_Show"" value=""1"" />", html)
        Assert.DoesNotContain("checked=""checked"" />Booking Portal", html)
        ' The refused post must leave record 2 with its seeded question.
        Assert.Contains("value=""Can I cancel a booking?""", visitor.Page("CompanyFAQedit.aspx?FAQID=2"))
    End Sub

    <Fact>
    Public Sub UntickedShowIsSavedAsZero()
        Dim visitor As Site = Site.SignedIn()
        ' Record 3 starts with Show ticked. The post then leaves x_Show out entirely, and the next
        ' read must show the box unticked.
        Assert.Contains("id=""x_Show"" value=""1"" checked=""checked""", visitor.Page("CompanyFAQedit.aspx?FAQID=3"))
        PostFAQ(visitor, "3", "x_CompanyID", "2", "x_FAQName_Unused", "Where is my ticket?", "x_Sort", "1", "x_ApplicationIDs", "2")
        Assert.Contains("id=""x_Show"" value=""1"" />", visitor.Page("CompanyFAQedit.aspx?FAQID=3"))
    End Sub

    <Fact>
    Public Sub NoKeyOrAnUnknownKeyGoesBackToTheList()
        Dim visitor As Site = Site.SignedIn()
        ' With no FAQID, or with a log key that matches no row, the page redirects to its list.
        Assert.Equal("CompanyFAQlist.aspx", Site.RedirectedTo(visitor.Get("CompanyFAQedit.aspx")))
        Assert.Equal("LogUserslist.aspx", Site.RedirectedTo(visitor.Get("LogUsersedit.aspx?Id=99")))
        ' The "No records found" error left by the redirect above appears on the next page read,
        ' here another log record.
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", visitor.Page("LogUsersedit.aspx?Id=2"))
    End Sub

    <Fact>
    Public Sub UserWithoutEditPermissionIsSentToTheList()
        ' The staff user can sign in but not edit, so both a GET and a POST are turned back to the
        ' list.
        Dim staff As Site = Site.SignedIn("staff", "staff123")
        Assert.Equal("CompanyFAQlist.aspx", Site.RedirectedTo(staff.Get("CompanyFAQedit.aspx?FAQID=4")))
        Assert.Equal("LogUserslist.aspx", Site.RedirectedTo(staff.Post("LogUsersedit.aspx", "a_edit", "U", "x_Id", "2", "x_User", "staff")))
        ' Reading record 2 as admin proves that the refused post did not replace its user with
        ' staff.
        Assert.Contains("id=""x_User"" size=""30"" maxlength=""255"" value=""admin""", Site.SignedIn().Page("LogUsersedit.aspx?Id=2"))
    End Sub
End Class
