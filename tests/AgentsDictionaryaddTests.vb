Imports Microsoft.Data.Sqlite

Public Class AgentsDictionaryaddTests

    ' LanguageID|AgentName of the entries with a name, read from the site's database (DB, as
    ' scripts/test.sh sets it)
    Private Shared Function Entries(name As String) As List(Of String)
        ' Each matching row becomes one string of the form LanguageID|AgentName, so one assertion
        ' can check both columns; an empty list means no row has exactly that name, and the
        ' refusal tests rely on that.
        Dim found As New List(Of String)
        Using db As New SqliteConnection("Data Source=" & Environment.GetEnvironmentVariable("DB"))
            db.Open()
            Dim cmd As SqliteCommand = db.CreateCommand()
            cmd.CommandText = "SELECT [LanguageID], [AgentName] FROM [AgentsDictionary] WHERE [AgentName] = $name"
            ' The name is bound as a parameter, so the ampersand and double quotes in the test
            ' names are matched exactly rather than being read as SQL.
            cmd.Parameters.AddWithValue("$name", name)
            Using dr As SqliteDataReader = cmd.ExecuteReader()
                While dr.Read()
                    ' For language 12 and the name Quoted Agent this adds 12|Quoted Agent.
                    found.Add(dr.GetInt32(0) & "|" & dr.GetString(1))
                End While
            End Using
        End Using
        Return found
    End Function

    <Fact>
    Public Sub AddsAnEntryAndReturnsToTheList()
        Dim visitor As Site = Site.SignedIn()
        Dim html As String = visitor.Page("AgentsDictionaryadd.aspx")
        ' The served form must carry the hidden a_add=A action and the client-side integer check;
        ' the post below sends these fields by hand, so it bypasses the script check.
        Assert.Contains("<input type=""hidden"" name=""a_add"" id=""a_add"" value=""A"" />", html)
        Assert.Contains("name=""x_LanguageID""", html)
        Assert.Contains("<textarea name=""x_AgentName""", html)
        Assert.Contains("!ew_CheckInteger(elm.value)", html)
        ' The name holds an ampersand and double quotes, so the database check below shows that
        ' the stored text kept them as typed.
        Dim response As HttpResponseMessage = visitor.Post("AgentsDictionaryadd.aspx", "t", "AgentsDictionary", "a_add", "A", "x_AgentID", "", "x_LanguageID", "12", "x_AgentName", "Added & ""Quoted"" Agent")
        Assert.Equal("AgentsDictionarylist.aspx", Site.RedirectedTo(response))
        ' Exactly one row must match, so a doubled insert would fail here too.
        Assert.Equal({"12|Added & ""Quoted"" Agent"}, Entries("Added & ""Quoted"" Agent"))
        ' The message is kept for the next page that shows messages
        Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded</p>", visitor.Page("AgentsDictionaryadd.aspx"))
    End Sub

    <Fact>
    Public Sub ServerRefusesMissingNameAndNonIntegerLanguageKeepingTheValues()
        Dim visitor As Site = Site.SignedIn()
        ' A name of one space must fail the server's required check, and the response body is read
        ' directly, so the form comes back with the error and the language still filled in.
        Dim html As String = visitor.Post("AgentsDictionaryadd.aspx", "a_add", "A", "x_AgentID", "", "x_LanguageID", "5", "x_AgentName", " ").Content.ReadAsStringAsync().Result
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Agent Name</p>", html)
        Assert.Contains("id=""x_LanguageID"" size=""30"" value=""5""", html)
        ' Here the name is valid but 5x is not an integer, so the integer rule fails; both posted
        ' values must be echoed back into the form.
        html = visitor.Post("AgentsDictionaryadd.aspx", "a_add", "A", "x_AgentID", "", "x_LanguageID", "5x", "x_AgentName", "Refused Agent").Content.ReadAsStringAsync().Result
        Assert.Contains("<p class=""ewErrorMessage"">Incorrect integer value</p>", html)
        Assert.Contains("id=""x_LanguageID"" size=""30"" value=""5x""", html)
        Assert.Contains(">Refused Agent</textarea>", html)
        ' Neither refused post may leave a row behind.
        Assert.Empty(Entries("Refused Agent"))
    End Sub

    <Fact>
    Public Sub SignedOutOrWithoutAddPermissionIsSentAway()
        ' A new Site carries no sign-in, so the add page sends it to login.
        Assert.Equal("login.aspx", Site.RedirectedTo(New Site().Get("AgentsDictionaryadd.aspx")))
        Dim staff As Site = Site.SignedIn("staff", "staff123")
        ' The staff account is signed in but has no add permission, so both the page and a direct
        ' post go back to the list, and the post must write nothing.
        Assert.Equal("AgentsDictionarylist.aspx", Site.RedirectedTo(staff.Get("AgentsDictionaryadd.aspx")))
        Dim response As HttpResponseMessage = staff.Post("AgentsDictionaryadd.aspx", "a_add", "A", "x_LanguageID", "1", "x_AgentName", "Staff Agent")
        Assert.Equal("AgentsDictionarylist.aspx", Site.RedirectedTo(response))
        Assert.Empty(Entries("Staff Agent"))
    End Sub
End Class
