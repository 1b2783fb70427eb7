''' <summary>The three list pages, on the rows of tests/sql/data.sql.</summary>
Public Class ListTests

    ''' <summary>The first cell text of each grid row, in order.</summary>
    Private Shared Function FirstCells(html As String, prefix As String) As List(Of String)
        ' Captures, in document order, the text of each div that starts with prefix and contains
        ' no tag; prefix goes into the pattern unescaped, so it must not hold regex
        ' metacharacters.
        Return Regex.Matches(html, "<div>(" & prefix & "[^<]*)</div>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    <Fact>
    Public Sub ClientContactTypeListShowsRowsAndTheLinksTheRightsAllow()
        Using b As Browser = Browser.SignedIn("lister", "pw1")
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Contains("Table: Client Contact Type", html)
            Assert.Contains("<a href=""ClientContactTypelist.aspx?export=print"">Printer Friendly</a>", html)
            Dim rows As List(Of String) = FirstCells(html, "Type ")
            ' The first page holds 20 of the 45 rows, and Type 45 leads because Sort values run
            ' opposite to the type numbers, as the Sort DESC check in the sorting test confirms.
            Assert.Equal(20, rows.Count)
            Assert.Equal("Type 45", rows(0)) ' default order: Sort ascending
            ' Boolean cells render as disabled radio buttons that reset the form on click, so the
            ' value shows but cannot be changed.
            Assert.Contains("value=""Yes"" checked onclick=""this.form.reset();"" disabled=""disabled""", html)
            Assert.Contains("value=""No"" onclick=""this.form.reset();"" disabled=""disabled""", html)
            Assert.Contains("ClientContactTypeview.aspx?ClientContactTypeID=45", html)
            ' lister's level yields only view links; the edit, delete and add links appear for
            ' admin below.
            Assert.DoesNotContain("ClientContactTypeedit.aspx", html)
            Assert.DoesNotContain("ClientContactTypedelete.aspx", html)
            Assert.DoesNotContain("ClientContactTypeadd.aspx", html)
        End Using
        Using b As Browser = Browser.SignedIn("admin", "admin")
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Contains("ClientContactTypeedit.aspx?ClientContactTypeID=45", html)
            Assert.Contains("ClientContactTypedelete.aspx?ClientContactTypeID=45", html)
            Assert.Contains("href=""ClientContactTypeadd.aspx"">Add</a>", html)
        End Using
    End Sub

    <Fact>
    Public Sub PagingFollowsStartPageNumberAndRecordsPerPageAndIsKeptInTheSession()
        Using b As Browser = Browser.SignedIn("admin", "admin")
            ' start is a 1-based record number; with 20 per page, start=21 is page 2 of
            ' ceil(45/20) = 3, with prev at start=1 and next at start=41.
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx?start=21")
            Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;40&nbsp;of&nbsp;45", html)
            Assert.Contains("name=""pageno"" id=""pageno"" value=""2""", html)
            Assert.Contains("ClientContactTypelist.aspx?start=1""><img src=""aspximages/prev.gif""", html)
            Assert.Contains("ClientContactTypelist.aspx?start=41""><img src=""aspximages/next.gif""", html)
            Assert.Contains("&nbsp;of&nbsp;3</span>", html)
            html = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;40", html) ' kept in the session
            ' 24 is moved to the first record of its page: (24 - 1) \ 20 * 20 + 1 = 21.
            html = b.Get("/admin/ClientContactTypelist.aspx?start=24")
            Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;40", html) ' put on a page boundary
            ' Page 9 would begin at record (9 - 1) * 20 + 1 = 161, beyond the 45 rows, so the last
            ' page, 41 to 45, is shown with next disabled.
            html = b.Get("/admin/ClientContactTypelist.aspx?pageno=9")
            Assert.Contains("Records&nbsp;41&nbsp;to&nbsp;45&nbsp;of&nbsp;45", html) ' past the end: last page
            Assert.Contains("aspximages/nextdisab.gif", html)
            Assert.Equal(5, FirstCells(html, "Type ").Count)
            ' 999999999 is below Integer.MaxValue (2,147,483,647) and is clamped like page 9,
            ' whereas 99999999999 is above it and yields page 1.
            html = b.Get("/admin/ClientContactTypelist.aspx?pageno=999999999")
            Assert.Contains("Records&nbsp;41&nbsp;to&nbsp;45&nbsp;of&nbsp;45", html) ' far past the end: last page
            html = b.Get("/admin/ClientContactTypelist.aspx?pageno=99999999999")
            Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;45", html) ' past the Integer range: first page
            ' 50 per page exceeds the 45 rows, so one page holds them all even though the session
            ' was on records 41 to 45; "all" likewise returns every row.
            html = b.Get("/admin/ClientContactTypelist.aspx?RecPerPage=50")
            Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;45&nbsp;of&nbsp;45", html)
            Assert.Contains("<option value=""50"" selected=""selected"">", html)
            html = b.Get("/admin/ClientContactTypelist.aspx?RecPerPage=all")
            Assert.Equal(45, FirstCells(html, "Type ").Count)
        End Using
    End Sub

    <Fact>
    Public Sub SortingByAColumnTogglesAndResets()
        Using b As Browser = Browser.SignedIn("admin", "admin")
            ' TypeName ascending puts Type 01 first, and the header's sort link then offers DESC,
            ' so clicking the column toggles its direction.
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx?order=TypeName&ordertype=ASC")
            Assert.Equal("Type 01", FirstCells(html, "Type ")(0))
            Assert.Contains("aspximages/sortup.gif", html)
            Assert.Contains("ew_Sort(event,'ClientContactTypelist.aspx?order=TypeName&ordertype=DESC',1);", html)
            html = b.Get("/admin/ClientContactTypelist.aspx?order=TypeName&ordertype=DESC")
            Assert.Contains("aspximages/sortdown.gif", html)
            ' Sort descending reverses the default order, which also puts Type 01 first.
            html = b.Get("/admin/ClientContactTypelist.aspx?order=Sort&ordertype=DESC")
            Assert.Equal("Type 01", FirstCells(html, "Type ")(0))
            html = b.Get("/admin/ClientContactTypelist.aspx")
            Assert.Equal("Type 01", FirstCells(html, "Type ")(0)) ' kept in the session
            ' resetsort clears the sort kept in the session, restoring the default Sort order with
            ' no sort icon.
            html = b.Get("/admin/ClientContactTypelist.aspx?cmd=resetsort")
            Assert.Equal("Type 45", FirstCells(html, "Type ")(0))
            Assert.DoesNotContain("aspximages/sort", html)
            html = b.Get("/admin/ClientContactTypelist.aspx?order=TypeName") ' no ordertype: ascending
            Assert.Equal("Type 01", FirstCells(html, "Type ")(0))
        End Using
    End Sub

    <Fact>
    Public Sub UserLanguageListShowsTheUsersNameOrTheRawID()
        Using b As Browser = Browser.SignedIn("lister", "pw1")
            ' LanguageCode descending puts L25 and L24 on the first page of 20 of 25 rows.
            Dim html As String = b.Get("/admin/UserLanguagelist.aspx?order=LanguageCode&ordertype=DESC")
            Assert.Contains("Table: User Language", html)
            Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25", html)
            ' L25's user cell shows the raw 99, whereas L24's user resolves to the name "List
            ' Only".
            Assert.Matches("<div>L25</div>\s*<a [^>]*></a></td>\s*<td>\s*<div>99</div>", html)
            Assert.Matches("<div>L24</div>\s*<a [^>]*></a></td>\s*<td>\s*<div>List Only</div>", html)
        End Using
    End Sub

    <Fact>
    Public Sub SiteManagementListShowsItsSixColumnsAsWritten()
        Using b As Browser = Browser.SignedIn("lister", "pw1")
            Dim html As String = b.Get("/admin/SiteManagementlist.aspx?order=TitleAR&ordertype=DESC")
            Assert.Contains("Table: Site Management", html)
            Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25", html)
            Assert.Equal("عنوان 25", FirstCells(html, "عنوان ")(0))
            ' TitleAR descending puts row 25 first; the pattern fixes all six cells in column
            ' order: the two titles, then 1, 25, 500 and 250 as stored.
            Assert.Matches("<div>عنوان 25</div>\s*<a [^>]*></a></td>\s*<td>\s*<div>Title 25</div>\s*</td>\s*<td>\s*<div>1</div>\s*</td>\s*<td>\s*<div>25</div>\s*</td>\s*<td>\s*<div>500</div>\s*</td>\s*<td>\s*<div>250</div>", html)
            Assert.DoesNotContain("ewGridLink", html)
        End Using
    End Sub
End Class
