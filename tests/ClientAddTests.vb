''' <summary>The Client add page. Every test that adds a Client is in this class, so they run one
''' at a time.</summary>
Public Class ClientAddTests

    ''' <summary>The ID of the Client with this name, read back through the copy form; 0 if none.</summary>
    Private Shared Function FindClient(b As Browser, name As String) As Integer
        ' IDs are probed from 1 through 20 only, so a matching Client with a higher ID is reported
        ' as 0.
        For id As Integer = 1 To 20
            Dim html As String = b.Get("/admin/Clientadd.aspx?ClientID=" & id)
            ' A missing ID is redirected away from the add page (ID 999 ends on Clientlist.aspx in
            ' the copy test), so the first gap in the IDs ends the search.
            If b.PageName <> "Clientadd.aspx" Then Exit For
            ' The name must appear exactly as an input's value attribute, so a name the page would
            ' HTML-encode, such as one with quotes, is not found.
            If html.Contains("value=""" & name & """") Then Return id
        Next
        Return 0
    End Function

    ''' <summary>
    ''' a_add=A asks for the insert; city 1 and user 4 are the Cairo and Same Company options
    ''' asserted in the form test, app defaults to 2 (Mobile), and an empty app leaves the required
    ''' Application field blank.
    ''' </summary>
    Private Shared Function Submit(b As Browser, name As String, mail As String, Optional app As String = "2") As String
        Return b.Post("/admin/Clientadd.aspx", "t", "Client", "a_add", "A", "x_RegisteredFromApplicationID", app,
                      "x_ClientName", name, "x_ClientCityID", "1", "x_ClientMail", mail, "x_UserID", "4")
    End Function

    <Fact>
    Public Sub TheFormOffersTheLookupsAndOnlyTheUsersOfTheOwnCompany()
        Using b As Browser = Browser.SignedIn("adder", "pw2")
            Dim html As String = b.Get("/admin/Clientadd.aspx")
            Assert.Matches("<option value=""2"">\s*Mobile\s*</option>", html)
            Assert.Matches("<option value=""1"">\s*Cairo\s*</option>", html)
            Assert.Matches("<option value=""3"">\s*Client Adder\s*</option>", html)
            Assert.Matches("<option value=""4"">\s*Same Company\s*</option>", html)
            ' adder's list holds only users 3 and 4 of its own company, so the Administrator user
            ' must not appear anywhere on the page.
            Assert.DoesNotContain("Administrator", html)
            Assert.Matches("<option value="""" selected=""selected"">\s*Please Select", html)
            Assert.Contains("onsubmit=""return Client_add.ValidateForm(this);""", html)
            Assert.Contains("Client_add.ValidateRequired = true;", html)
        End Using
    End Sub

    <Fact>
    Public Sub AValidSubmitAddsTheRowAndReturnsWithTheSuccessMessageShownOnce()
        Using b As Browser = Browser.SignedIn("adder", "pw2")
            Submit(b, "Added Client", "added@example.com")
            ' The add redirects to the Client list, and Browser follows it, so PageName reports
            ' where the redirect chain ended.
            Assert.Equal("Clientlist.aspx", b.PageName)
        End Using
        Using b As Browser = Browser.SignedIn("admin", "admin")
            Submit(b, "Admin Client", "admin@example.com")
            ' The message is read on a different list page, so it travels with the session rather
            ' than the page, and the second load proves it is shown only once.
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded</p>", html)
            html = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.DoesNotContain("Add succeeded", html)
            Dim id As Integer = FindClient(b, "Added Client")
            ' ID 1 is the preexisting Existing Client row, so a newly added row must have a higher
            ' ID.
            Assert.True(id > 1)
            html = b.Get("/admin/Clientadd.aspx?ClientID=" & id)
            Assert.Contains("value=""added@example.com""", html)
            ' The copy form preselects user 4, which shows the posted x_UserID was stored.
            Assert.Matches("<option value=""4"" selected=""selected"">", html)
        End Using
    End Sub

    <Fact>
    Public Sub AnInvalidSubmitAddsNothingAndShowsEachProblem()
        Using b As Browser = Browser.SignedIn("adder", "pw2")
            ' Application is left empty and the mail is malformed, so both errors are expected in
            ' one message, in field order, with the entered values redisplayed.
            Dim html As String = Submit(b, "Rejected Client", "not-an-address", app:="")
            Assert.Equal("Clientadd.aspx", b.PageName)
            Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Application<br>Incorrect email - Client Mail</p>", html)
            Assert.Contains("value=""not-an-address""", html)
            Assert.Contains("value=""Rejected Client""", html)
        End Using
        Using b As Browser = Browser.SignedIn("admin", "admin")
            ' 0 means no ID from 1 to 20 has a copy form holding that name, so nothing was
            ' inserted.
            Assert.Equal(0, FindClient(b, "Rejected Client"))
        End Using
    End Sub

    <Fact>
    Public Sub CopyFillsTheFormFromTheRowOrSendsToTheListWhenThereIsNone()
        Using b As Browser = Browser.SignedIn("admin", "admin")
            Dim html As String = b.Get("/admin/Clientadd.aspx?ClientID=1")
            Assert.Contains("value=""Existing Client""", html)
            Assert.Contains("value=""existing@example.com""", html)
            Assert.Matches("<option value=""2"" selected=""selected"">\s*Mobile", html)
            ' A source ID with no row redirects to the Client list instead of showing an empty
            ' form.
            b.Get("/admin/Clientadd.aspx?ClientID=999")
            Assert.Equal("Clientlist.aspx", b.PageName)
            html = b.Get("/admin/UserLanguagelist.aspx")
            Assert.Contains("No records found", html)
            Submit(b, "After A Missing Copy", "copy@example.com") ' the missing row's key is still kept
            html = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Contains("Add succeeded", html)
            ' The add after the failed copy still succeeds and gets an ID above the seeded row.
            Assert.True(FindClient(b, "After A Missing Copy") > 1)
        End Using
    End Sub
End Class
