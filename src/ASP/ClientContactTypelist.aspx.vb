' Builds the HTML body of a paged list of client contact type records, shown inside a master page,
' with one column each for TypeName, Sort and Show. The constructor fills shared resource and
' dependency state once. FrameworkInitialize attaches that state to each instance, builds the
' control tree and registers __RenderContent as the render method of the "Content" template.
' __RenderContent loads the recordset and works out the first and last record of the page. It then
' writes an upper pager panel, a header row, one table row per record on the page and a lower
' pager panel, and closes the reader between the table and the lower panel. When
' ClientContactType.Export is non-empty, the pagers, add links and scripts are left out.
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Derives from Global.ClientContactTypelist and overrides only framework hooks; all list and
    ''' table state used while rendering is read through ClientContactType_list and
    ''' ClientContactType.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class ClientContactTypelist
        Inherits Global.ClientContactTypelist

        ''' <summary>
        ''' Shared by every instance of the page; it turns True once the first constructor has
        ''' filled the two shared fields below, so later requests reuse them instead of reading them
        ''' again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the string resource read once; FrameworkInitialize passes it to
        ''' SetStringResourcePointer, which is where the WriteUTF8ResourceString calls in
        ''' __RenderContent take their text from.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependency list built once from the six paths in the constructor and attached
        ''' again to every new instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every construction, before the one-time block, so each instance carries its
            ' own virtual path even when the shared setup is skipped.
            Me.AppRelativeVirtualPath = "~/admin/ClientContactTypelist.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' A VB array declared with upper bound 5 has six slots, 0 through 5, which matches
                ' the six assignments below; adding a dependency means raising the bound as well.
                Dim dependencies(5) As String
                dependencies(0) = "~/admin/ClientContactTypelist.aspx"
                dependencies(1) = "~/admin/ewmenu.ascx"
                dependencies(2) = "~/admin/ewmenu.ascx.vb"
                dependencies(3) = "~/admin/masterpage.master"
                dependencies(4) = "~/admin/masterpage.master.vb"
                dependencies(5) = "~/admin/ClientContactTypelist.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after both shared fields are filled, so if
                ' ReadStringResource or GetWrappedFileDependencies throws, the next construction
                ' tries the whole setup again.
                __initialized = True
            End If
            ' Runs on every construction, outside the one-time block; ScriptTimeout is counted in
            ' seconds, so this gives a request a very long time before the server ends it.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' With a render delegate the content control has no child controls of its own; all of
            ' its HTML comes from __RenderContent when the page renders.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole list page straight to the writer in a fixed order: validation script,
        ''' title, messages, upper pager, grid, lower pager, footer. Paging state is set near the
        ''' top and read again by the pagers and the row loop, so the order of these steps matters.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' An empty Export value means the page is viewed in the browser; only then are the
            ' client validation script and its resource text around it written.
            If ew_Empty(ClientContactType.Export) Then
                Me.WriteUTF8ResourceString(__w, 7788, 586, True)
                __w.Write(vbCrLf & "ClientContactType_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 8374, 438, True)
            End If
            ' A new reader is loaded on every render; it is only read forward below and is closed
            ' and disposed once the grid form has been written.
            ClientContactType_list.Recordset = ClientContactType_list.LoadRecordset()
            ClientContactType_list.StartRec = 1
            ' A non-positive page size means all records on one page: with DisplayRecs 0 and
            ' TotalRecs 37, DisplayRecs becomes 37, so the page shows records 1 to 37.
            If ClientContactType_list.DisplayRecs <= 0 Then ClientContactType_list.DisplayRecs = ClientContactType_list.TotalRecs
            ' StartRec stays 1 when exporting all records, so the export covers the whole set and
            ' not just the page the user was on.
            If Not (ClientContactType.ExportAll AndAlso ew_NotEmpty(ClientContactType.Export)) Then ClientContactType_list.SetUpStartRec()
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(ClientContactType.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            ' Export links are placed inside the title paragraph, just after the caption.
            ClientContactType_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            ClientContactType_list.ShowPageHeader()
            ClientContactType_list.ShowMessage()
            ' Opens the outer grid table that holds the upper panel, the form and the lower panel;
            ' it is closed near the end of this method.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            If ew_Empty(ClientContactType.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' The pager form is left out while the grid is in gridadd or gridedit mode, so the
                ' user cannot page away from rows being edited.
                If Not (ClientContactType.CurrentAction = "gridadd" OrElse ClientContactType.CurrentAction = "gridedit") Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' Created only if no pager exists yet, from StartRec, DisplayRecs and
                    ' TotalRecs as they stand here; the lower panel reuses this same object, so
                    ' both pagers show the same page.
                    If ClientContactType_list.Pager Is Nothing Then ClientContactType_list.Pager = New cPrevNextPager(ClientContactType_list.StartRec, ClientContactType_list.DisplayRecs, ClientContactType_list.TotalRecs)
                    ' With records the pager shows page buttons and the record range; without any
                    ' it shows a single message instead.
                    If ClientContactType_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four buttons works the same way: when enabled it links to
                        ' PageUrl followed directly by start= and that button's Start value,
                        ' otherwise it shows a greyed image with no link. PageUrl therefore has to
                        ' end in a query separator for the link to work.
                        If ClientContactType_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContactType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContactType_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If ClientContactType_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContactType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContactType_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' Text box holding the current page number; the pager form has no action
                        ' or method, so a browser submits it to the same URL as a GET with pageno
                        ' in the query.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(ClientContactType_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If ClientContactType_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContactType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContactType_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If ClientContactType_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContactType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContactType_list.Pager.LastButton.Start)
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
                        __w.Write(ClientContactType_list.Pager.PageCount)
                        ' Shows the record range, e.g. Record 21 To 40 Of 45, from the pager's
                        ' FromIndex, ToIndex and RecordCount.
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(ClientContactType_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(ClientContactType_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(ClientContactType_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' Message choice when there are no records: without list permission
                        ' NoPermission, with a SearchWhere of exactly "0=101" EnterSearchCriteria,
                        ' otherwise NoRecord.
                        If Security.CanList Then
                            If ClientContactType_list.SearchWhere = "0=101" Then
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
                    ' The page-size selector is shown only when there are records; changing it
                    ' submits the pager form at once.
                    If ClientContactType_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        ' Hidden t field sends the table name with the RecPerPage choice.
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ClientContactType"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        ' An option is marked selected only when DisplayRecs equals it exactly;
                        ' any other page size, such as the all-records case, marks none, and the
                        ' browser then shows the first option, 20.
                        If ClientContactType_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If ClientContactType_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If ClientContactType_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' The add link is written only when the user has add permission; it points to
                ' AddUrl.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(ClientContactType_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The grid form posts back to the page and carries the table name in its own hidden t
            ' field.
            __w.Write(vbCrLf & "<form name=""fClientContactTypelist"" id=""fClientContactTypelist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""ClientContactType"" />" & vbCrLf & "<div id=""gmp_ClientContactType"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' With no records the grid table is left out and only the empty form and its panel are
            ' written.
            If ClientContactType_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                __w.Write(ClientContactType.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' RenderListOptions runs before the left and right option cells are rendered, so
                ' the header has the same option columns as the body rows.
                ClientContactType_list.RenderListOptions()
                ClientContactType_list.ListOptions.Render("header", "left")
                If ClientContactType.TypeName.Visible Then
                    ' An empty SortUrl means the column cannot be sorted and shows a plain
                    ' caption; otherwise the caption is wrapped in a div that calls ew_Sort with
                    ' that URL on mouse down.
                    If ClientContactType.SortUrl(ClientContactType.TypeName) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContactType.TypeName.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContactType.SortUrl(ClientContactType.TypeName))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContactType.TypeName.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        ' Shows an up arrow for "ASC" and a down arrow for "DESC"; any other Sort
                        ' value leaves the arrow cell empty.
                        If ClientContactType.TypeName.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContactType.TypeName.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as TypeName, applied to the Sort column.
                If ClientContactType.Sort.Visible Then
                    If ClientContactType.SortUrl(ClientContactType.Sort) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContactType.Sort.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContactType.SortUrl(ClientContactType.Sort))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContactType.Sort.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContactType.Sort.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContactType.Sort.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern again, for the Show column.
                If ClientContactType.Show.Visible Then
                    If ClientContactType.SortUrl(ClientContactType.Show) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContactType.Show.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContactType.SortUrl(ClientContactType.Show))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContactType.Show.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContactType.Show.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContactType.Show.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ClientContactType_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' StopRec is the last record number to write: all records when exporting all,
                ' otherwise the end of the page, capped at TotalRecs.
                If ClientContactType.ExportAll AndAlso ew_NotEmpty(ClientContactType.Export) Then
                    ClientContactType_list.StopRec = ClientContactType_list.TotalRecs
                Else
                    ' Example: StartRec 21 and DisplayRecs 20 give a page end of 40; with
                    ' TotalRecs 45, 45 > 40 so StopRec is 40, and with TotalRecs 35 StopRec
                    ' becomes 35.
                    If ClientContactType_list.TotalRecs > ClientContactType_list.StartRec + ClientContactType_list.DisplayRecs - 1 Then
                        ClientContactType_list.StopRec = ClientContactType_list.StartRec + ClientContactType_list.DisplayRecs - 1
                    Else
                        ClientContactType_list.StopRec = ClientContactType_list.TotalRecs
                    End If
                End If

                ' Reads past the StartRec - 1 records before the page and counts each successful
                ' read in RecCnt; for StartRec 21 it reads up to 20 rows without writing them.
                If ClientContactType_list.Recordset IsNot Nothing AndAlso ClientContactType_list.Recordset.HasRows Then
                    Dim i As Integer
                    For i = 1 To ClientContactType_list.StartRec - 1
                        If ClientContactType_list.Recordset.Read() Then
                            ClientContactType_list.RecCnt += 1
                        End If
                    Next
                ElseIf Not ClientContactType.AllowAddDeleteRow AndAlso ClientContactType_list.StopRec = 0 Then
                    ' With no rows to read, when rows cannot be added or deleted and StopRec is 0,
                    ' StopRec takes GridAddRowCount, so the loop below runs that many times.
                    ClientContactType_list.StopRec = ClientContactType.GridAddRowCount
                End If

                ' Initialize aggregate
                ClientContactType.RowType = 6
                ' Attributes are reset first so nothing from an earlier row leaks into this call,
                ' which runs once before any data row is read.
                ClientContactType.ResetAttrs()
                ClientContactType_list.RenderRow()
                ClientContactType_list.RowCnt = 0
                Dim recordsetEof As Boolean = False
                ' Each pass counts one record in RecCnt until it reaches StopRec; RowCnt counts
                ' only the rows actually written, so on the page starting at record 21 it runs 1
                ' to 20.
                Do While ClientContactType_list.RecCnt < ClientContactType_list.StopRec
                    If ClientContactType.CurrentAction <> "gridadd" AndAlso Not recordsetEof Then
                        ' In gridadd mode nothing is read; otherwise reading stops after the first
                        ' failed Read, though the loop keeps counting until RecCnt reaches
                        ' StopRec.
                        recordsetEof = Not ClientContactType_list.Recordset.Read()
                    End If
                    ClientContactType_list.RecCnt += 1
                    ' Only records at or after StartRec are written; after the skip loop, RecCnt
                    ' normally already equals StartRec - 1.
                    If ClientContactType_list.RecCnt >= ClientContactType_list.StartRec Then
                        ClientContactType_list.RowCnt += 1

                        ' Set up key count
                        ClientContactType_list.KeyCount = ew_ConvertToInt(ClientContactType_list.RowIndex)

                        ' Init row class and style
                        ClientContactType.ResetAttrs()
                        ' The CSS class is cleared for each row so a class set while rendering one
                        ' row does not carry over to the next.
                        ClientContactType.CssClass = ""
                        ' In gridadd mode no values are loaded from the reader; otherwise the
                        ' current row of the reader fills the field values before RenderRow.
                        If ClientContactType.CurrentAction = "gridadd" Then
                        Else
                            ClientContactType_list.LoadRowValues(ClientContactType_list.Recordset) ' Load row values
                        End If
                        ClientContactType.RowType = 1 ' Render view
                        ' Mouse over, mouse out and click handlers are attached before RenderRow,
                        ' so that call sees them with the rest of the row attributes.
                        ew_SetAttr(ClientContactType.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        ' RenderRow builds each field's CellAttributes, ViewAttributes and
                        ' ListViewValue from the loaded values; the cells below only write those
                        ' results.
                        ClientContactType_list.RenderRow()

                        ' Render list options
                        ClientContactType_list.RenderListOptions()
                        ' RowAttributes, including the handlers set above, go straight into the
                        ' opening tr tag.
                        __w.Write(vbCrLf & vbTab & "<tr")
                        __w.Write(ClientContactType.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        ClientContactType_list.ListOptions.Render("body", "left")
                        If ClientContactType.TypeName.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContactType.TypeName.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContactType.TypeName.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContactType.TypeName.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "<a name=""")
                            ' Anchor named PageObjName plus _row_ plus RowCnt, e.g. a suffix of
                            ' _row_3 for the third row on the page; it is written only in the
                            ' TypeName cell, so a hidden TypeName column leaves the rows without
                            ' anchors.
                            __w.Write(ClientContactType_list.PageObjName & "_row_" & ClientContactType_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(ClientContactType_list.PageObjName & "_row_" & ClientContactType_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        If ClientContactType.Sort.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContactType.Sort.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContactType.Sort.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContactType.Sort.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If ClientContactType.Show.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContactType.Show.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' The box is checked only when the value converts to the string "1"; a
                            ' null value converts to an empty string and gives an unchecked box.
                            If Convert.ToString(ClientContactType.Show.CurrentValue) = "1" Then
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(ClientContactType.Show.ListViewValue)
                                ' The checkbox is disabled and resets the form on click, so it
                                ' only displays the value and never changes it.
                                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            Else
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(ClientContactType.Show.ListViewValue)
                                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ClientContactType_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                Loop
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The reader is closed and disposed once the grid is written; the lower pager uses
            ' only the counts already held in Pager.
            If ClientContactType_list.Recordset IsNot Nothing Then
                ClientContactType_list.Recordset.Close()
                ClientContactType_list.Recordset.Dispose()
            End If
            ' The lower panel, unlike the upper one, is written only when there are records and
            ' the page is not exported.
            If ClientContactType_list.TotalRecs > 0 Then
                If ew_Empty(ClientContactType.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    If Not (ClientContactType.CurrentAction = "gridadd" OrElse ClientContactType.CurrentAction = "gridedit") Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' Pager was normally created in the upper panel, so this keeps the same
                        ' object and the same start, size and total.
                        If ClientContactType_list.Pager Is Nothing Then ClientContactType_list.Pager = New cPrevNextPager(ClientContactType_list.StartRec, ClientContactType_list.DisplayRecs, ClientContactType_list.TotalRecs)
                        If ClientContactType_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            If ClientContactType_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContactType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContactType_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If ClientContactType_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContactType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContactType_list.Pager.PrevButton.Start)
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
                            __w.Write(ClientContactType_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If ClientContactType_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContactType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContactType_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If ClientContactType_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContactType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContactType_list.Pager.LastButton.Start)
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
                            __w.Write(ClientContactType_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContactType_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContactType_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContactType_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            If Security.CanList Then
                                If ClientContactType_list.SearchWhere = "0=101" Then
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
                        If ClientContactType_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ClientContactType"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            If ClientContactType_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If ClientContactType_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If ClientContactType_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(ClientContactType_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened before the upper panel.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            ' The page footer comes after the grid and before the startup script block.
            ClientContactType_list.ShowPageFooter()
            If ew_Empty(ClientContactType.Export) Then
                ' Empty startup script block, written only in the browser view.
                __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As ClientContactTypelist)
            ' Code page 65001 is UTF-8, the encoding used for the response.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the "Content" template; its builder only attaches __RenderContent, so the
            ' template's output is whatever that method writes.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' Adds a single line-break literal to the page's own control list, next to the content
            ' template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Points this instance at the shared string resource from offset 0; this is where the
            ' WriteUTF8ResourceString calls read from.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant that stays the same for every instance of this page type.
            Return 1773245043
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Hands the request to the base page's processing unchanged.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
