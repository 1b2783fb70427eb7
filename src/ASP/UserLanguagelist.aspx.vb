' Renders a paged, sortable grid of records that each show a LanguageCode and a UserID column,
' inside the "Content" placeholder of a master page. Construction fills shared resource and
' dependency fields once. FrameworkInitialize then attaches them to each instance and registers
' __BuildControlContent, which sets __RenderContent as the placeholder's render delegate.
' __RenderContent loads the recordset and fixes the start and stop records. It then writes an
' upper pager panel, the grid rows and a matching lower pager panel, and closes the recordset
' before the lower panel is written. When Export is non-empty, the pagers, add links and scripts
' are left out, and the export-all setting can widen the output to every record.
Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class UserLanguagelist
    Inherits Global.UserLanguagelist

    ''' <summary>
    ''' Shared by every instance of the page; it is set only after both the resource and the
    ''' dependency list are stored, so later constructions skip reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Read once and reused; FrameworkInitialize points each instance at it from offset 0, and
    ''' WriteUTF8ResourceString copies slices of it out by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped list built once in the constructor and added to every instance in
    ''' FrameworkInitialize, so a change to any listed file affects the page.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Set on each instance, before the once-only block, so every page object carries its
        ' virtual path even when the shared setup is skipped.
        Me.AppRelativeVirtualPath = "~/admin/UserLanguagelist.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' The list covers the menu control, the master page and their code files as well as
            ' this page, because the page renders inside them.
            Dim dependencies As String() = New String() { _
                "~/admin/UserLanguagelist.aspx", _
                "~/admin/ewmenu.ascx", _
                "~/admin/ewmenu.ascx.vb", _
                "~/admin/masterpage.master", _
                "~/admin/masterpage.master.vb", _
                "~/admin/UserLanguagelist.aspx.vb"}
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Runs for every construction, outside the once-only block, so each request gets the same
        ' script timeout.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' No child controls are added here; the container's output is whatever __RenderContent
        ' writes when the container renders.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole content region in one pass, reading state from UserLanguage and
    ''' UserLanguage_list; an empty Export means the normal interactive page, while a non-empty one
    ''' suppresses the pagers, add links and scripts.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write(vbCrLf)
        ' The resource slices before and after this line wrap the literal that turns on
        ' client-side validation, and they are written only for the interactive page.
        If ew_Empty(UserLanguage.Export) Then
            Me.WriteUTF8ResourceString(__w, 27894, 551, True)
            __w.Write(vbCrLf & "UserLanguage_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 28445, 428, True)
        End If
        ' StartRec is reset to 1 right after the load; SetUpStartRec below may then move it, and
        ' every later paging figure is taken from the values settled here.
        UserLanguage_list.Recordset = UserLanguage_list.LoadRecordset()
        UserLanguage_list.StartRec = 1
        ' A page size of zero or less means show everything: with 37 records the page size becomes
        ' 37.
        If UserLanguage_list.DisplayRecs <= 0 Then UserLanguage_list.DisplayRecs = UserLanguage_list.TotalRecs
        ' By De Morgan, SetUpStartRec is skipped only when ExportAll is on and Export is
        ' non-empty; StartRec then stays 1, so an export-all begins at the first record.
        If Not UserLanguage.ExportAll OrElse Not ew_NotEmpty(UserLanguage.Export) Then UserLanguage_list.SetUpStartRec()
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(UserLanguage.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        UserLanguage_list.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        UserLanguage_list.ShowPageHeader()
        UserLanguage_list.ShowMessage()
        ' This outer grid table wraps the upper panel, the main form and the lower panel, and it
        ' is closed near the end of the method.
        __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
        If ew_Empty(UserLanguage.Export) Then
            __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
            ' The pager form is left out while the current action is gridadd or gridedit, so no
            ' page navigation is offered mid-edit.
            If UserLanguage.CurrentAction <> "gridadd" AndAlso UserLanguage.CurrentAction <> "gridedit" Then
                __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                ' The pager is created only if none exists, from StartRec, DisplayRecs and
                ' TotalRecs. It must come after SetUpStartRec and the DisplayRecs fallback, and
                ' the lower panel reuses this same object.
                If UserLanguage_list.Pager Is Nothing Then UserLanguage_list.Pager = New cPrevNextPager(UserLanguage_list.StartRec, UserLanguage_list.DisplayRecs, UserLanguage_list.TotalRecs)
                ' With records present, navigation and counts are written; otherwise one message
                ' is written in their place.
                If UserLanguage_list.Pager.RecordCount > 0 Then
                    __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Page"))
                    __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                    ' Each of the four buttons follows the same rule: when enabled it is a link
                    ' made of PageUrl followed directly by start= and that button's start record;
                    ' when disabled it is a greyed image with no link.
                    If UserLanguage_list.Pager.FirstButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(UserLanguage_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(UserLanguage_list.Pager.FirstButton.Start)
                        __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                    If UserLanguage_list.Pager.PrevButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(UserLanguage_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(UserLanguage_list.Pager.PrevButton.Start)
                        __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    ' The pageno box shows the current page inside ewpagerform, which has no
                    ' method attribute, so submitting it sends a GET back to the page.
                    __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                    __w.Write("pageno")
                    __w.Write(""" id=""")
                    __w.Write("pageno")
                    __w.Write(""" value=""")
                    __w.Write(UserLanguage_list.Pager.CurrentPage)
                    __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                    If UserLanguage_list.Pager.NextButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(UserLanguage_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(UserLanguage_list.Pager.NextButton.Start)
                        __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                    If UserLanguage_list.Pager.LastButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(UserLanguage_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(UserLanguage_list.Pager.LastButton.Start)
                        __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    ' Total pages follow, then a "from–to of" record range, all taken from the
                    ' pager rather than recounted here.
                    __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(UserLanguage_list.Pager.PageCount)
                    __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Record"))
                    __w.Write("&nbsp;")
                    __w.Write(UserLanguage_list.Pager.FromIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("To"))
                    __w.Write("&nbsp;")
                    __w.Write(UserLanguage_list.Pager.ToIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(UserLanguage_list.Pager.RecordCount)
                    __w.Write("</span>" & vbCrLf)
                Else
                    ' With no records, the message depends on permission first: without list
                    ' rights NoPermission is shown, otherwise either EnterSearchCriteria or
                    ' NoRecord.
                    If Security.CanList Then
                        ' The literal filter "0=101" is treated as a marker for "no search run
                        ' yet", so the user is asked for criteria instead of being told nothing
                        ' matched.
                        If UserLanguage_list.SearchWhere = "0=101" Then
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
                ' The page-size selector appears only when there are records, and changing it
                ' submits the pager form. An option is marked selected only when DisplayRecs is
                ' exactly 20, 50 or 100. With the show-all fallback giving 37, none is marked and
                ' the browser shows the first option, 20.
                If UserLanguage_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                    __w.Write(Language.Phrase("RecordsPerPage"))
                    __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""UserLanguage"" />" & vbCrLf & "<select name=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" id=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                    If UserLanguage_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                    __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                    If UserLanguage_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                    __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                    If UserLanguage_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                    __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                End If
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
            ' The add link is shown only to users with add rights, and its target comes from
            ' AddUrl.
            If Security.CanAdd Then
                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                __w.Write(UserLanguage_list.AddUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("AddLink"))
                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
        End If
        ' The grid lives in a form that posts back to the page; the middle-panel div is written
        ' even when there are no records, so the form is always present.
        __w.Write(vbCrLf & "<form name=""fUserLanguagelist"" id=""fUserLanguagelist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""UserLanguage"" />" & vbCrLf & "<div id=""gmp_UserLanguage"" class=""ewGridMiddlePanel"">" & vbCrLf)
        ' The table with its header and body is written only when TotalRecs is above zero;
        ' otherwise the form holds an empty panel.
        If UserLanguage_list.TotalRecs > 0 Then
            __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            __w.Write(UserLanguage.TableCustomInnerHtml)
            __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
            ' List options are rendered before their header cells are written on the left and
            ' right of the field columns.
            UserLanguage_list.RenderListOptions()
            UserLanguage_list.ListOptions.Render("header", "left")
            If UserLanguage.LanguageCode.Visible Then
                ' An empty sort URL gives a plain caption. Otherwise the header calls ew_Sort with
                ' that URL, and an up or down arrow appears only when the field's Sort is exactly
                ' "ASC" or "DESC".
                If UserLanguage.SortUrl(UserLanguage.LanguageCode) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(UserLanguage.LanguageCode.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(UserLanguage.SortUrl(UserLanguage.LanguageCode))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(UserLanguage.LanguageCode.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If UserLanguage.LanguageCode.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf UserLanguage.LanguageCode.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' UserID follows the same header rule as LanguageCode: a plain caption without a sort
            ' URL, and a clickable header with an optional direction arrow with one.
            If UserLanguage.UserID.Visible Then
                If UserLanguage.SortUrl(UserLanguage.UserID) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(UserLanguage.UserID.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(UserLanguage.SortUrl(UserLanguage.UserID))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(UserLanguage.UserID.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If UserLanguage.UserID.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf UserLanguage.UserID.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            UserLanguage_list.ListOptions.Render("header", "right")
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
            ' StopRec is the last record number to output. For example, with StartRec 21 and
            ' DisplayRecs 20 the page end is 40: TotalRecs 45 gives StopRec 40, and TotalRecs 35
            ' gives 35. An export-all outputs through TotalRecs.
            If UserLanguage.ExportAll AndAlso ew_NotEmpty(UserLanguage.Export) Then
                UserLanguage_list.StopRec = UserLanguage_list.TotalRecs
            Else
                If UserLanguage_list.TotalRecs > UserLanguage_list.StartRec + UserLanguage_list.DisplayRecs - 1 Then
                    UserLanguage_list.StopRec = UserLanguage_list.StartRec + UserLanguage_list.DisplayRecs - 1
                Else
                    UserLanguage_list.StopRec = UserLanguage_list.TotalRecs
                End If
            End If
            ' The reader only moves forward, so rows before StartRec are read and dropped, adding
            ' one to RecCnt for each row actually read; with StartRec 21 this makes 20 reads.
            If UserLanguage_list.Recordset IsNot Nothing AndAlso UserLanguage_list.Recordset.HasRows Then
                For i As Integer = 1 To UserLanguage_list.StartRec - 1
                    If UserLanguage_list.Recordset.Read() Then
                        UserLanguage_list.RecCnt += 1
                    End If
                Next
            ElseIf Not UserLanguage.AllowAddDeleteRow AndAlso UserLanguage_list.StopRec = 0 Then
                UserLanguage_list.StopRec = UserLanguage.GridAddRowCount
            End If
            ' One RenderRow pass runs with row type 6 and freshly reset attributes before any
            ' record row is read.
            UserLanguage.RowType = 6
            UserLanguage.ResetAttrs()
            UserLanguage_list.RenderRow()
            ' RowCnt counts only rows written on this page, so the row anchors number from 1.
            UserLanguage_list.RowCnt = 0
            Dim eof As Boolean = False
            ' RecCnt advances on every pass whether or not a read succeeds. Once Read returns
            ' False, eof stays set and Read is not called again. In gridadd no reads happen at
            ' all.
            While UserLanguage_list.RecCnt < UserLanguage_list.StopRec
                If UserLanguage.CurrentAction <> "gridadd" AndAlso Not eof Then eof = Not UserLanguage_list.Recordset.Read()
                UserLanguage_list.RecCnt += 1
                ' After the skip loop, RecCnt is usually StartRec−1, so the first pass writes a
                ' row. If the skip ran out early, say 15 rows read for StartRec 21, passes 16 to
                ' 20 write nothing.
                If UserLanguage_list.RecCnt >= UserLanguage_list.StartRec Then
                    UserLanguage_list.RowCnt += 1
                    UserLanguage_list.KeyCount = ew_ConvertToInt(UserLanguage_list.RowIndex)
                    UserLanguage.ResetAttrs()
                    UserLanguage.CssClass = ""
                    ' In gridadd the field values are not loaded from the reader; otherwise they
                    ' come from the reader's current row.
                    If UserLanguage.CurrentAction <> "gridadd" Then
                        UserLanguage_list.LoadRowValues(UserLanguage_list.Recordset)
                    End If
                    UserLanguage.RowType = 1
                    ' Every data row gets mouse-over, mouse-out and click handlers that pass the
                    ' row element to the page's client functions.
                    ew_SetAttr(UserLanguage.RowAttrs, New String(,) { _
                        {"onmouseover", "ew_MouseOver(event, this);"}, _
                        {"onmouseout", "ew_MouseOut(event, this);"}, _
                        {"onclick", "ew_Click(event, this);"}})
                    ' RenderRow and RenderListOptions run before the tr is written, so
                    ' RowAttributes, the cell attributes and the view values all reflect this row.
                    UserLanguage_list.RenderRow()
                    UserLanguage_list.RenderListOptions()
                    __w.Write(vbCrLf & vbTab & "<tr")
                    __w.Write(UserLanguage.RowAttributes)
                    __w.Write(">" & vbCrLf)
                    UserLanguage_list.ListOptions.Render("body", "left")
                    If UserLanguage.LanguageCode.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(UserLanguage.LanguageCode.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(UserLanguage.LanguageCode.ViewAttributes)
                        __w.Write(">")
                        __w.Write(UserLanguage.LanguageCode.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "<a name=""")
                        ' The anchor is PageObjName plus _row_ plus RowCnt, so the third row on
                        ' any page gets "..._row_3"; it is written only when the LanguageCode
                        ' column is visible.
                        __w.Write(UserLanguage_list.PageObjName & "_row_" & UserLanguage_list.RowCnt)
                        __w.Write(""" id=""")
                        __w.Write(UserLanguage_list.PageObjName & "_row_" & UserLanguage_list.RowCnt)
                        __w.Write("""></a></td>" & vbCrLf & vbTab)
                    End If
                    If UserLanguage.UserID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(UserLanguage.UserID.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(UserLanguage.UserID.ViewAttributes)
                        __w.Write(">")
                        __w.Write(UserLanguage.UserID.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    UserLanguage_list.ListOptions.Render("body", "right")
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                End If
            End While
            __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
        ' The recordset is closed and disposed once the grid is written, whether or not rows were
        ' shown, so nothing after this point may read from it.
        If UserLanguage_list.Recordset IsNot Nothing Then
            UserLanguage_list.Recordset.Close()
            UserLanguage_list.Recordset.Dispose()
        End If
        ' The lower panel repeats the upper one but only when records exist, and it reuses the
        ' pager already built above instead of recounting.
        If UserLanguage_list.TotalRecs > 0 Then
            If ew_Empty(UserLanguage.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                If UserLanguage.CurrentAction <> "gridadd" AndAlso UserLanguage.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    If UserLanguage_list.Pager Is Nothing Then UserLanguage_list.Pager = New cPrevNextPager(UserLanguage_list.StartRec, UserLanguage_list.DisplayRecs, UserLanguage_list.TotalRecs)
                    If UserLanguage_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        If UserLanguage_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserLanguage_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserLanguage_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If UserLanguage_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserLanguage_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserLanguage_list.Pager.PrevButton.Start)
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
                        __w.Write(UserLanguage_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If UserLanguage_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserLanguage_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserLanguage_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If UserLanguage_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserLanguage_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserLanguage_list.Pager.LastButton.Start)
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
                        __w.Write(UserLanguage_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(UserLanguage_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(UserLanguage_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(UserLanguage_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        If Security.CanList Then
                            If UserLanguage_list.SearchWhere = "0=101" Then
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
                    ' This check always holds here, since the whole lower panel sits inside the
                    ' TotalRecs test above.
                    If UserLanguage_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""UserLanguage"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        If UserLanguage_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If UserLanguage_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If UserLanguage_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' As in the upper panel, the add link depends only on add rights.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(UserLanguage_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
        End If
        ' Closes the outer grid table opened before the upper panel.
        __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
        ' The footer comes after the grid table, whatever the export mode.
        UserLanguage_list.ShowPageFooter()
        ' The startup script block is written only for the interactive page, never into exported
        ' output.
        If ew_Empty(UserLanguage.Export) Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As UserLanguagelist)
        ' The code page and master page are set on the page itself before the content template is
        ' registered.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template for the "Content" placeholder does no work until it is instantiated, at
        ' which point __BuildControlContent attaches the render delegate.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' The page's own child is a single line break; all visible output comes through the
        ' content template.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The shared resource is attached at offset 0 before the tree is built, so the offsets
        ' passed to WriteUTF8ResourceString resolve against it.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' The shared dependency list is added to each instance after its control tree is built.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed value, so every instance reports the same type hash code.
        Return -1309114632
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Request handling is passed unchanged to the base page.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
