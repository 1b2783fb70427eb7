''' <summary>The sign-in page and the security every page runs first.</summary>
Public Class SignInTests

    <Fact>
    Public Sub AnonymousVisitorOfEachPageEndsOnTheSignInForm()
        ' Each of the four protected pages must send a browser with no session to the sign-in
        ' form.
        For Each page As String In {"ClientContactTypelist.aspx", "UserLanguagelist.aspx", "SiteManagementlist.aspx", "Clientadd.aspx"}
            Using b As New Browser()
                Dim html As String = b.Get("/admin/" & page)
                Assert.Equal("login.aspx", b.PageName)
                Assert.Contains("name=""password""", html)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SigningInReturnsToThePageFirstAskedFor()
        Using b As New Browser()
            ' The anonymous request records the page asked for, query included, so after sign-in
            ' the browser lands on page 2 of UserLanguage, records 21 to 25.
            b.Get("/admin/UserLanguagelist.aspx?start=21")
            Dim html As String = b.Post("/admin/login.aspx", "username", "admin", "password", "admin")
            Assert.Equal("UserLanguagelist.aspx", b.PageName)
            Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;25&nbsp;of&nbsp;25", html)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordOrEmptyUserNameShowsAMessageOnTheForm()
        Using b As New Browser()
            Dim html As String = b.Post("/admin/login.aspx", "username", "admin", "password", "wrong")
            Assert.Equal("login.aspx", b.PageName)
            Assert.Contains("Incorrect user name or password", html)
            html = b.Post("/admin/login.aspx", "username", "", "password", "admin")
            Assert.Equal("login.aspx", b.PageName)
            Assert.Contains("Please enter user name", html)
            ' A failed sign-in leaves the session anonymous, so a protected page still redirects
            ' to login.
            b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Equal("login.aspx", b.PageName)
        End Using
    End Sub

    <Fact>
    Public Sub AUserIsSentAwayFromAPageHisLevelMayNotUse()
        ' adder's level has no rights on ClientContactType; lister's level may list Clients but not add them
        Using b As Browser = Browser.SignedIn("adder", "pw2")
            ' With no right on the table, adder is sent to the sign-in page, whereas lister, who
            ' may list but not add, is sent to the Client list.
            b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Equal("login.aspx", b.PageName)
        End Using
        Using b As Browser = Browser.SignedIn("lister", "pw1")
            b.Get("/admin/Clientadd.aspx")
            Assert.Equal("Clientlist.aspx", b.PageName)
        End Using
    End Sub

    <Fact>
    Public Sub SigningInWithNoPageToReturnToLandsOnTheFirstPageTheLevelMayUse()
        ' Each triple is user name, password and expected landing page; SignedIn posts with no
        ' earlier page, so the landing depends only on the level.
        For Each landing As String() In {New String() {"admin", "admin", "ClientContactTypelist.aspx"},
                                         New String() {"langlister", "pw4", "UserLanguagelist.aspx"},
                                         New String() {"adder", "pw2", "Clientadd.aspx"}}
            Using b As Browser = Browser.SignedIn(landing(0), landing(1))
                Assert.Equal(landing(2), b.PageName)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RememberMeSignsANewSessionIn()
        Dim remembered As Cookie
        Using b As New Browser()
            b.Post("/admin/login.aspx", "username", "lister", "password", "pw1", "rememberme", "1")
            ' Single requires that a remember-me sign-in leaves exactly one cookie whose name ends
            ' in _AutoLogin.
            remembered = b.Cookies.GetAllCookies().Cast(Of Cookie)().Single(Function(c) c.Name.EndsWith("_AutoLogin"))
        End Using
        ' A new Browser starts with an empty cookie container, so only the copied cookie can sign
        ' it in.
        Using b As New Browser()
            b.Cookies.Add(remembered)
            b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Equal("ClientContactTypelist.aspx", b.PageName)
        End Using
        Using b As New Browser()
            ' Changing the remembered value must void it: the forged cookie signs nobody in, and
            ' the page redirects to login.
            remembered.Value = "lister|forged"
            b.Cookies.Add(remembered)
            b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Equal("login.aspx", b.PageName)
        End Using
    End Sub
End Class
