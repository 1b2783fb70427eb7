''' <summary>The list pages' exports.</summary>
Public Class ExportTests

    <Fact>
    Public Sub PrintExportGivesTheWholeGridOnAPlainPage()
        Using b As Browser = Browser.SignedIn("admin", "admin")
            Dim html As String = b.Get("/admin/ClientContactTypelist.aspx?export=print")
            Assert.Contains("Table: Client Contact Type", html)
            ' 45 is every Client Contact Type row, more than the 20 a list page shows, so the
            ' print export ignores paging and drops the pager, script and row links.
            Assert.Equal(45, Regex.Matches(html, "<div>Type \d+</div>").Count)
            Assert.DoesNotContain("ewPager", html)
            Assert.DoesNotContain("ew.js", html)
            Assert.DoesNotContain("ewRowLink", html)
        End Using
    End Sub

    <Fact>
    Public Sub ExcelExportIsADownloadOfTheGrid()
        Using b As Browser = Browser.SignedIn("admin", "admin")
            Dim html As String = b.Get("/admin/SiteManagementlist.aspx?export=excel")
            Assert.Equal("application/vnd.ms-excel", b.Response.Content.Headers.ContentType.MediaType)
            Assert.Equal("SiteManagement.xls", b.Response.Content.Headers.ContentDisposition.FileName)
            ' 25 is every Site Management row, whereas the list shows 1 to 20 of 25, so the Excel
            ' download is unpaged and carries no script.
            Assert.Equal(25, Regex.Matches(html, "<div>Title \d+</div>").Count)
            Assert.DoesNotContain("<script", html)
        End Using
    End Sub
End Class
