Imports Microsoft.Data.Sqlite

Public Class DeletePagesTests

    <Fact>
    Public Sub DeleteAUserLanguage()
        Dim visitor As Site = Site.SignedIn()
        ' The confirm page lists the record and writes its key into key_m; the delete post sends
        ' that key back together with a_delete=D.
        Dim html As String = visitor.Page("UserLanguagedelete.aspx?UserLanguageID=2")
        Assert.Contains("<div>fr</div>", html)
        Assert.Contains("<div>Staff Member</div>", html)
        Assert.Contains("name=""key_m"" id=""key_m"" value=""2""", html)
        Assert.Equal("UserLanguagelist.aspx", Site.RedirectedTo(visitor.Post("UserLanguagedelete.aspx?UserLanguageID=2", "a_delete", "D", "key_m", "2")))
        ' The record is gone, so the same page now sends the visitor to the list.
        Assert.Equal("UserLanguagelist.aspx", Site.RedirectedTo(visitor.Get("UserLanguagedelete.aspx?UserLanguageID=2")))
        ' The success message waits for the next page that shows messages, here the delete page of
        ' another record.
        Assert.Contains("<p class=""ewSuccessMessage"">Delete succeeded</p>", visitor.Page("UserLanguagedelete.aspx?UserLanguageID=1"))
    End Sub

    <Fact>
    Public Sub DeleteABranchDictionaryEntry()
        Dim visitor As Site = Site.SignedIn()
        Dim html As String = visitor.Page("CompanyBranchDictionarydelete.aspx?BranchID=2&LanguageID=1")
        ' A two-part key is written into key_m as BranchID,LanguageID, here 2,1.
        For Each value As String In {"<div>City Branch</div>", "<div>4 Market Street</div>", "<div>Site Administrator</div>", "<div>07/01/2026 10:15:00</div>", "value=""2,1"""}
            Assert.Contains(value, html)
        Next
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Post("CompanyBranchDictionarydelete.aspx?BranchID=2&LanguageID=1", "a_delete", "D", "key_m", "2,1")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionaryview.aspx?BranchID=2&LanguageID=1")))
    End Sub

    <Fact>
    Public Sub NoKeyReturnsToTheList()
        Dim visitor As Site = Site.SignedIn()
        ' No key at all, or only BranchID for the two-part table, cannot pick a record.
        Assert.Equal("UserLanguagelist.aspx", Site.RedirectedTo(visitor.Get("UserLanguagedelete.aspx")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionarydelete.aspx?BranchID=1")))
    End Sub

    <Fact>
    Public Sub WithoutDeletePermissionBackToTheList()
        Dim visitor As Site = Site.SignedIn("staff", "staff123")
        ' Staff have no delete permission, so even a direct delete post only returns to the list.
        Assert.Equal("UserLanguagelist.aspx", Site.RedirectedTo(visitor.Post("UserLanguagedelete.aspx?UserLanguageID=1", "a_delete", "D", "key_m", "1")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Post("CompanyBranchDictionarydelete.aspx?BranchID=1&LanguageID=1", "a_delete", "D", "key_m", "1,1")))
        ' The records are still there
        Site.SignedIn().Page("UserLanguagedelete.aspx?UserLanguageID=1")
        Site.SignedIn().Page("CompanyBranchDictionaryview.aspx?BranchID=1&LanguageID=1")
    End Sub

    <Fact>
    Public Sub SeveralKeysAtOnce()
        Dim visitor As Site = Site.SignedIn()
        ' Posting several key_m values without a_delete shows one confirm page listing every
        ' chosen record, and nothing is deleted yet.
        Dim response As HttpResponseMessage = visitor.Post("CompanyBranchDictionarydelete.aspx", "key_m", "3,1", "key_m", "3,2")
        Dim html As String = response.Content.ReadAsStringAsync().Result
        For Each value As String In {"<div>Airport Desk</div>", "<div>Comptoir Aeroport</div>", "value=""3,1""", "value=""3,2"""}
            Assert.Contains(value, html)
        Next
        ' With a_delete=D both rows go in one post; afterwards each key on its own leads back to
        ' the list.
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Post("CompanyBranchDictionarydelete.aspx", "a_delete", "D", "key_m", "3,1", "key_m", "3,2")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionarydelete.aspx?BranchID=3&LanguageID=1")))
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Get("CompanyBranchDictionarydelete.aspx?BranchID=3&LanguageID=2")))
    End Sub

    <Fact>
    Public Sub ARefusedRowDeleteKeepsTheRowsDeletedBeforeIt()
        ' The database refuses to delete the second row of each batch (DB, as scripts/test.sh sets it)
        Using db As New SqliteConnection("Data Source=" & Environment.GetEnvironmentVariable("DB"))
            db.Open()
            Dim cmd As SqliteCommand = db.CreateCommand()
            ' Adds user languages 10 and 11 and branch 9 in languages 1 and 2. The triggers abort
            ' only the delete of 11 and of branch 9 in language 2, the second key of each batch.
            cmd.CommandText = "INSERT INTO [UserLanguage] ([UserLanguageID], [LanguageCode]) VALUES (10, 'de'), (11, 'it');" &
                "INSERT INTO [CompanyBranchDictionary] ([BranchID], [LanguageID], [Name]) VALUES (9, 1, 'North Desk'), (9, 2, 'Bureau Nord');" &
                "CREATE TRIGGER [KeepLanguage] BEFORE DELETE ON [UserLanguage] WHEN old.[UserLanguageID] = 11 BEGIN SELECT RAISE(ABORT, 'kept'); END;" &
                "CREATE TRIGGER [KeepBranch] BEFORE DELETE ON [CompanyBranchDictionary] WHEN old.[BranchID] = 9 AND old.[LanguageID] = 2 BEGIN SELECT RAISE(ABORT, 'kept'); END"
            cmd.ExecuteNonQuery()
        End Using
        Dim visitor As Site = Site.SignedIn()
        ' Each array holds the delete page, the two keys to post and the text of the first row.
        For Each pair As String() In {({"UserLanguagedelete.aspx", "10", "11", "<div>de</div>"}), ({"CompanyBranchDictionarydelete.aspx", "9,1", "9,2", "<div>North Desk</div>"})}
            Dim response As HttpResponseMessage = visitor.Post(pair(0), "a_delete", "D", "key_m", pair(1), "key_m", pair(2))
            Dim html As String = response.Content.ReadAsStringAsync().Result
            ' The database's abort text must reach the page, and the first row's text must still
            ' be shown.
            Assert.Contains("'kept'", html)
            Assert.Contains(pair(3), html)
        Next
    End Sub

    <Fact>
    Public Sub PostedDeleteMatchingNothingKeepsTheNoRecordMessage()
        Dim visitor As Site = Site.SignedIn()
        ' Branch 1 exists, but not in language 9: the whole key must match
        Assert.Equal("CompanyBranchDictionarylist.aspx", Site.RedirectedTo(visitor.Post("CompanyBranchDictionarydelete.aspx", "a_delete", "D", "key_m", "1,9")))
        ' That next page shows the waiting message above branch 1 in language 2, named Siege.
        Dim html As String = visitor.Page("CompanyBranchDictionarydelete.aspx?BranchID=1&LanguageID=2")
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", html)
        Assert.Contains("<div>Siege</div>", html)
    End Sub
End Class
