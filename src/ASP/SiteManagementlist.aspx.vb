' Builds the list page for the SiteManagement table, rendered as HTML into the master page's
' "Content" region. The constructor caches a string resource and a dependency list in shared
' fields once. FrameworkInitialize then wires the master page, the content template and the
' dependencies. At render time __RenderContent writes everything. It loads the recordset and works
' out the start record and page size. It then writes a title, an upper pager, a sortable header
' row and one table row per record in the current page, then a lower pager. The page-level
' SiteManagement_list object carries the recordset, counters and pager from each step to the next.
Imports System.Web.UI
Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class SiteManagementlist
        Inherits Global.SiteManagementlist

        ''' <summary>
        ''' Shared across every instance of the page, so the resource read and dependency list are
        ''' built by the first construction only and reused by later requests.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds what ReadStringResource returned; FrameworkInitialize points each instance at it
        ''' so WriteUTF8ResourceString can write segments of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six dependency paths, re-registered on every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Sets the page's virtual path, fills the shared caches on first use and raises the script
        ''' timeout for every request.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Sub New()
            ' Set before anything else so the page reports the admin path regardless of how it was
            ' reached.
            Me.AppRelativeVirtualPath = "~/admin/SiteManagementlist.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In Visual Basic the bound is the last index, so this array has six slots, 0
                ' through 5, matching the six assignments below.
                Dim dependencies(5) As String
                dependencies(0) = "~/admin/SiteManagementlist.aspx"
                dependencies(1) = "~/admin/ewmenu.ascx"
                dependencies(2) = "~/admin/ewmenu.ascx.vb"
                dependencies(3) = "~/admin/masterpage.master"
                dependencies(4) = "~/admin/masterpage.master.vb"
                dependencies(5) = "~/admin/SiteManagementlist.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last, so a failure while reading the resource or wrapping the dependencies
                ' leaves the flag False and the next construction tries again.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and is assigned on each construction, not just the
            ' first, so every request of this page gets the long limit.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Hands rendering of the content container to __RenderContent as a delegate, so the list
        ''' markup is written straight to the output at render time instead of being built from
        ''' child controls.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole list body. The order matters: the recordset is loaded and
        ''' StartRec/DisplayRecs fixed first, and the pager built for the upper panel is reused by
        ''' the lower one. The recordset is consumed row by row in the body loop and closed before
        ''' the lower panel, so nothing after that point may read it.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' An empty Export value means a normal browser view; only then are the client-side
            ' script blocks and the pager panels written.
            If ew_Empty(SiteManagement.Export) Then
                Me.WriteUTF8ResourceString(__w, 22484, 565, True)
                ' Written between the two resource segments so the client list object has
                ' required-field validation switched on before the second segment runs.
                __w.Write(vbCrLf & "SiteManagement_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 23049, 432, True)
            End If
            ' The returned recordset stays on SiteManagement_list until it is closed near the end
            ' of this method.
            SiteManagement_list.Recordset = SiteManagement_list.LoadRecordset()
            ' Default start; SetUpStartRec below may move it to the page the request asks for.
            SiteManagement_list.StartRec = 1
            ' A zero or negative page size falls back to TotalRecs as it stands after the load, so
            ' all records show on one page; e.g. DisplayRecs 0 with 37 records gives DisplayRecs
            ' 37.
            If SiteManagement_list.DisplayRecs <= 0 Then SiteManagement_list.DisplayRecs = SiteManagement_list.TotalRecs
            ' By De Morgan this skips SetUpStartRec only when ExportAll is set and an export
            ' format is given, so an export-all run keeps StartRec at 1 and later takes every
            ' record.
            If Not SiteManagement.ExportAll OrElse Not ew_NotEmpty(SiteManagement.Export) Then SiteManagement_list.SetUpStartRec()
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(SiteManagement.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            ' Export options are rendered inside the title paragraph, after the table caption.
            SiteManagement_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            SiteManagement_list.ShowPageHeader()
            SiteManagement_list.ShowMessage()
            ' Opens the outer grid table that is closed only after the lower pager, near the end
            ' of this method.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            If ew_Empty(SiteManagement.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' No pager form is written while the grid is in grid-add or grid-edit mode.
                If SiteManagement.CurrentAction <> "gridadd" AndAlso SiteManagement.CurrentAction <> "gridedit" Then
                    ' This form has no method attribute, so the page-size select below submits it
                    ' as a GET request.
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The pager is created only once per page object; the lower panel reuses this
                    ' same instance, so both panels show the same page state.
                    If SiteManagement_list.Pager Is Nothing Then SiteManagement_list.Pager = New cPrevNextPager(SiteManagement_list.StartRec, SiteManagement_list.DisplayRecs, SiteManagement_list.TotalRecs)
                    ' Navigation is drawn only when the pager has records; otherwise one of three
                    ' messages takes its place.
                    If SiteManagement_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four navigation buttons is either a link carrying that
                        ' button's start record or a disabled image with the same alt text.
                        If SiteManagement_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            ' PageUrl is written directly before "start=", so it must already end
                            ' with a query separator for the link to form a valid query string.
                            __w.Write(SiteManagement_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(SiteManagement_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If SiteManagement_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(SiteManagement_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(SiteManagement_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' The current page number is shown in an editable text box named pageno
                        ' inside the pager form.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(SiteManagement_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If SiteManagement_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(SiteManagement_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(SiteManagement_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If SiteManagement_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(SiteManagement_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(SiteManagement_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' Closes the button row with the total page count, then opens the cell
                        ' that shows the record range.
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(SiteManagement_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        ' Shows the pager's first and last record index on this page and the total
                        ' record count.
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(SiteManagement_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(SiteManagement_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(SiteManagement_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' With no records, a user who lacks list permission sees the NoPermission
                        ' phrase instead of a search or empty message.
                        If Security.CanList Then
                            ' When SearchWhere is exactly the string "0=101", the user is prompted
                            ' for search criteria rather than told there are no records.
                            If SiteManagement_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' The page-size selector appears only when the table has at least one record.
                    If SiteManagement_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        ' The hidden t field sends the table name along when the page-size form
                        ' submits.
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""SiteManagement"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        ' Choosing a size submits the pager form at once. An option is marked
                        ' selected only when DisplayRecs is exactly 20, 50 or 100, so after the
                        ' fallback above (say 37) none is marked and the browser shows the first
                        ' option.
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        If SiteManagement_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If SiteManagement_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If SiteManagement_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The main form posts back to the same page and carries the table name in a hidden
            ' field; it wraps the grid even when there are no records.
            __w.Write(vbCrLf & "<form name=""fSiteManagementlist"" id=""fSiteManagementlist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""SiteManagement"" />" & vbCrLf & "<div id=""gmp_SiteManagement"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' The header and body rows are written only when there are records; with none, the
            ' form stays empty.
            If SiteManagement_list.TotalRecs > 0 Then
                ' The data attributes name the CSS classes for highlighted, selected and edited
                ' rows, for use by client script.
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                ' The table's custom inner HTML is written unescaped, straight after the opening
                ' table tag.
                __w.Write(SiteManagement.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' List options are computed before the header so the left and right option cells
                ' line up with the body rows.
                SiteManagement_list.RenderListOptions()
                SiteManagement_list.ListOptions.Render("header", "left")
                ' A column header is written only if the field is visible. An empty SortUrl gives
                ' a plain caption. Otherwise the caption is wrapped in a clickable div that calls
                ' ew_Sort with that URL, and an up or down arrow shows for a sort of "ASC" or
                ' "DESC". Any other sort value shows no arrow.
                If SiteManagement.TitleAR.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.TitleAR) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.TitleAR.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.TitleAR))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.TitleAR.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.TitleAR.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.TitleAR.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as the TitleAR column, for TitleEN.
                If SiteManagement.TitleEN.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.TitleEN) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.TitleEN.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.TitleEN))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.TitleEN.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.TitleEN.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.TitleEN.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern, for SortAR.
                If SiteManagement.SortAR.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.SortAR) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.SortAR.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.SortAR))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.SortAR.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.SortAR.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.SortAR.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern, for SortEN.
                If SiteManagement.SortEN.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.SortEN) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.SortEN.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.SortEN))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.SortEN.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.SortEN.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.SortEN.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern, for ViewsAR.
                If SiteManagement.ViewsAR.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.ViewsAR) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.ViewsAR.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.ViewsAR))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.ViewsAR.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.ViewsAR.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.ViewsAR.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern, for ViewsEN; the column order here must match the order of
                ' the body cells below.
                If SiteManagement.ViewsEN.Visible Then
                    If SiteManagement.SortUrl(SiteManagement.ViewsEN) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(SiteManagement.ViewsEN.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(SiteManagement.SortUrl(SiteManagement.ViewsEN))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(SiteManagement.ViewsEN.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If SiteManagement.ViewsEN.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf SiteManagement.ViewsEN.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Right-hand list options close the header row, mirroring the left-hand ones
                ' rendered before the first column.
                SiteManagement_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' Export-all runs to the last record; otherwise the page ends at StartRec +
                ' DisplayRecs - 1, capped at TotalRecs.
                If SiteManagement.ExportAll AndAlso ew_NotEmpty(SiteManagement.Export) Then
                    SiteManagement_list.StopRec = SiteManagement_list.TotalRecs
                Else
                    ' E.g. StartRec 41 and DisplayRecs 20 give 60: with 100 records StopRec is 60,
                    ' with 55 records it is capped at 55.
                    If SiteManagement_list.TotalRecs > SiteManagement_list.StartRec + SiteManagement_list.DisplayRecs - 1 Then
                        SiteManagement_list.StopRec = SiteManagement_list.StartRec + SiteManagement_list.DisplayRecs - 1
                    Else
                        SiteManagement_list.StopRec = SiteManagement_list.TotalRecs
                    End If
                End If
                ' Becomes True once Read reports no more rows; after that Read is not called
                ' again.
                Dim recordsetEof As Boolean
                ' Reads past the rows before the current page, one Read per skipped record, and
                ' advances RecCnt for each row actually read; e.g. StartRec 41 reads up to 40
                ' rows.
                If SiteManagement_list.Recordset IsNot Nothing AndAlso SiteManagement_list.Recordset.HasRows Then
                    For skipIndex As Integer = 1 To SiteManagement_list.StartRec - 1
                        If SiteManagement_list.Recordset.Read() Then
                            SiteManagement_list.RecCnt += 1
                        End If
                    Next
                ElseIf Not SiteManagement.AllowAddDeleteRow AndAlso SiteManagement_list.StopRec = 0 Then
                    SiteManagement_list.StopRec = SiteManagement.GridAddRowCount
                End If
                ' The row type is set and attributes reset before this first RenderRow call, ahead
                ' of any per-record rendering.
                SiteManagement.RowType = 6
                SiteManagement.ResetAttrs()
                SiteManagement_list.RenderRow()
                ' RowCnt counts rows written on this page, starting from 1, while RecCnt counts
                ' records from the start of the set.
                SiteManagement_list.RowCnt = 0
                recordsetEof = False
                ' Runs until RecCnt reaches StopRec; e.g. after skipping 40 rows with StopRec 60,
                ' it runs 20 times.
                Do While SiteManagement_list.RecCnt < SiteManagement_list.StopRec
                    ' In grid-add mode no record is read, so only the counter advances.
                    If SiteManagement.CurrentAction <> "gridadd" AndAlso Not recordsetEof Then recordsetEof = Not SiteManagement_list.Recordset.Read()
                    SiteManagement_list.RecCnt += 1
                    ' Only records at or after StartRec produce output; the skip loop above
                    ' normally makes this hold on every pass.
                    If SiteManagement_list.RecCnt >= SiteManagement_list.StartRec Then
                        SiteManagement_list.RowCnt += 1
                        ' The key count follows RowIndex, converted to an integer by
                        ' ew_ConvertToInt.
                        SiteManagement_list.KeyCount = ew_ConvertToInt(SiteManagement_list.RowIndex)
                        ' Attributes and CSS class are cleared for each row so settings from the
                        ' previous record do not carry over.
                        SiteManagement.ResetAttrs()
                        SiteManagement.CssClass = ""
                        ' In grid-add mode nothing is loaded; otherwise the current recordset row
                        ' is copied into the field values before rendering.
                        If SiteManagement.CurrentAction = "gridadd" Then
                        Else
                            SiteManagement_list.LoadRowValues(SiteManagement_list.Recordset)
                        End If
                        ' The row type is set before the RowAttrs assignment and RenderRow, so the
                        ' row is rendered with this type and with the mouse-over, mouse-out and
                        ' click handlers attached.
                        SiteManagement.RowType = 1
                        ew_SetAttr(SiteManagement.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        SiteManagement_list.RenderRow()
                        ' List options are re-rendered for each row, so their state follows the
                        ' record just loaded.
                        SiteManagement_list.RenderListOptions()
                        __w.Write(vbCrLf & vbTab & "<tr")
                        ' The row's attributes, including the handlers set above, are written
                        ' inside the opening tr tag.
                        __w.Write(SiteManagement.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        SiteManagement_list.ListOptions.Render("body", "left")
                        ' Each visible field writes its cell attributes, view attributes and list
                        ' value. The field's own rendering produces that value, which is written
                        ' here without further encoding.
                        If SiteManagement.TitleAR.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.TitleAR.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.TitleAR.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.TitleAR.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "<a name=""")
                            ' An anchor named from PageObjName and the 1-based row number is
                            ' placed in the first column only, so each row on the page can be
                            ' linked to.
                            __w.Write(SiteManagement_list.PageObjName & "_row_" & SiteManagement_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(SiteManagement_list.PageObjName & "_row_" & SiteManagement_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern for TitleEN, without the row anchor.
                        If SiteManagement.TitleEN.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.TitleEN.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.TitleEN.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.TitleEN.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern for SortAR.
                        If SiteManagement.SortAR.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.SortAR.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.SortAR.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.SortAR.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern for SortEN.
                        If SiteManagement.SortEN.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.SortEN.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.SortEN.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.SortEN.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern for ViewsAR.
                        If SiteManagement.ViewsAR.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.ViewsAR.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.ViewsAR.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.ViewsAR.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern for ViewsEN; the order must match the header columns.
                        If SiteManagement.ViewsEN.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(SiteManagement.ViewsEN.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(SiteManagement.ViewsEN.ViewAttributes)
                            __w.Write(">")
                            __w.Write(SiteManagement.ViewsEN.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Right-hand options end the row, mirroring the left-hand ones.
                        SiteManagement_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                Loop
                ' Closes the data table opened only when there were records.
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            ' Closes the middle panel and main form, whatever the record count.
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The recordset is closed and disposed here even if no rows were shown; the lower
            ' panel below uses only the pager and counters.
            If SiteManagement_list.Recordset IsNot Nothing Then
                SiteManagement_list.Recordset.Close()
                SiteManagement_list.Recordset.Dispose()
            End If
            ' Unlike the upper panel, which also shows empty-state messages, the lower pager is
            ' written only when there is at least one record and the page is not being exported.
            If SiteManagement_list.TotalRecs > 0 Then
                If ew_Empty(SiteManagement.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    If SiteManagement.CurrentAction <> "gridadd" AndAlso SiteManagement.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' Normally the pager already exists from the upper panel and is reused, so
                        ' both panels agree on page numbers and buttons.
                        If SiteManagement_list.Pager Is Nothing Then SiteManagement_list.Pager = New cPrevNextPager(SiteManagement_list.StartRec, SiteManagement_list.DisplayRecs, SiteManagement_list.TotalRecs)
                        ' The navigation markup below repeats the upper panel's buttons, page box,
                        ' page count and record range.
                        If SiteManagement_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            If SiteManagement_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(SiteManagement_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(SiteManagement_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If SiteManagement_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(SiteManagement_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(SiteManagement_list.Pager.PrevButton.Start)
                                __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                            __w.Write("pageno")
                            __w.Write(""" id=""")
                            __w.Write("pageno")
                            __w.Write(""" value=""")
                            __w.Write(SiteManagement_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If SiteManagement_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(SiteManagement_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(SiteManagement_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If SiteManagement_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(SiteManagement_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(SiteManagement_list.Pager.LastButton.Start)
                                __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(SiteManagement_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(SiteManagement_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(SiteManagement_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(SiteManagement_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            ' The same permission and search-criteria checks as the upper panel,
                            ' for when the pager reports no records.
                            If Security.CanList Then
                                If SiteManagement_list.SearchWhere = "0=101" Then
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                Else
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("NoRecord"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                End If
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoPermission"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        End If
                        __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        ' Adds the same 20, 50 and 100 page-size selector as the upper panel.
                        If SiteManagement_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""SiteManagement"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            If SiteManagement_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If SiteManagement_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If SiteManagement_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened after the page messages.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            ' The page footer comes after the grid and before the closing script.
            SiteManagement_list.ShowPageFooter()
            ' The trailing resource script segment is written only in the normal browser view,
            ' matching the script blocks written at the top.
            If ew_Empty(SiteManagement.Export) Then Me.WriteUTF8ResourceString(__w, 23481, 475, True)
        End Sub

        ''' <summary>
        ''' Sets the page's code page and master page, then runs culture setup before the content
        ''' template is attached.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As SiteManagementlist)
            ' Code page 65001 is UTF-8, matching the UTF-8 resource writes in __RenderContent.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Binds the "Content" template to __BuildControlContent, so the list markup fills the
            ' master page's region of that name.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' Adds a line break as a literal child of the page.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters: the base setup runs first, then the string resource pointer is set before
        ''' the control tree is built, and the cached file dependencies are added last.
        ''' </summary>
        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Each instance points at the shared resource read in the constructor, so
            ' WriteUTF8ResourceString can find its offsets.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -106312927
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
