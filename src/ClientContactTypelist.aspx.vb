' Serves the list page for client contact types. Page_Load builds a cClientContactType_list
' worker, registers it as CurrentPage, and runs its Page_Init: login and permission checks, export
' parameters, and list and export option setup. It then runs Page_Main, which settles records per
' page, the sort order and the list filter and stores them in session state through the table
' object. Page_Unload disposes the worker, which runs Page_Terminate to fire unload hooks and
' close the connection and the table and user objects. The table and user objects live on the
' parent page, and the worker reaches them through forwarding properties.
Partial Public Class ClientContactTypelist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created fresh in each Page_Load and released in Page_Unload; it is also assigned to
    ''' CurrentPage so shared helpers can reach it.
    ''' </summary>
    Public ClientContactType_list As cClientContactType_list

    ' Page_Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        ClientContactType_list = New cClientContactType_list(Me)

        ' Global page object
        CurrentPage = ClientContactType_list

        ' Page init (after object created)
        ClientContactType_list.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ' Page_Init must run before the header is written, because it fills gsExport and
        ' gsExportFile and sends a login redirect when a check fails.
        ew_Header(False)
        ' Page_Main only prepares state: records per page, sort, and the filter saved to session.
        ' It writes no rows itself.
        ClientContactType_list.Page_Main()
    End Sub

    ' Page_Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The guard covers requests where Page_Load never created the worker. Dispose calls
        ' Page_Terminate with an empty URL, so no redirect comes from here.
        If ClientContactType_list IsNot Nothing Then
            ClientContactType_list.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Per-request worker that holds paging counters, row and export URLs, option collections and
    ''' message accessors, and drives security, sorting, paging and row loading for the
    ''' ClientContactType table.
    ''' </summary>
    Public Class cClientContactType_list
        Inherits AspNetMakerPage
        Implements System.IDisposable

        Dim RsWrk As ArrayList
        Dim drWrk As System.Data.Common.DbDataReader
        Dim sSqlWrk As String
        Dim sWhereWrk As String
        Dim sFilterWrk As String
        Dim arwrk() As String
        Dim alwrk As ArrayList
        Dim odwrk As System.Collections.Specialized.OrderedDictionary
        Dim armultiwrk() As String

        ' Page URLs
        Public AddUrl As String = ""
        ''' <summary>
        ''' The row URLs stay empty until RenderRow copies them from the table object for the
        ''' current row. RenderListOptions then uses them to build the view, edit and delete links.
        ''' </summary>
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""

        ' Export URLs
        Public ExportPrintUrl As String = ""
        ''' <summary>
        ''' The constructor fills each export URL as PageUrl plus an export= value. Page_Init reads
        ''' that value back into ClientContactType.Export.
        ''' </summary>
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""

        ' Button URLs
        Public InlineAddUrl As String = ""
        ''' <summary>
        ''' The constructor sets InlineAddUrl, GridAddUrl and GridEditUrl as PageUrl plus an a=
        ''' action. InlineCopyUrl and InlineEditUrl are refreshed per row in RenderRow.
        ''' </summary>
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""

        ''' <summary>
        ''' ShowPageHeader and ShowPageFooter pass these through the Page_DataRendering and
        ''' Page_DataRendered hooks before writing them, so a hook can supply or change the text.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Display records per page
        Public DisplayRecs As Integer

        ' Start record, stop record, total records
        Public StartRec As Integer
        ''' <summary>
        ''' StartRec is 1-based. SetUpStartRec moves it to the first record of a page, so (StartRec
        ''' - 1) is a multiple of DisplayRecs.
        ''' </summary>
        Public StopRec As Integer
        ''' <summary>
        ''' -1 means the count is unknown. LoadRecordset sets the value.
        ''' </summary>
        Public TotalRecs As Integer

        ' Record range
        Public RecRange As Integer

        ' Global search
        Public SearchWhere As String

        ' Record count
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer

        ' Master/Detail
        Public DbMasterFilter As String
        ''' <summary>
        ''' Page_Main resets both filters to empty, and DbDetailFilter is merged into the list
        ''' filter there.
        ''' </summary>
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean

        ' List options
        Public ListOptions As cListOptions
        ''' <summary>
        ''' Export links are rendered in span tags separated by two non-breaking spaces, as
        ''' configured in the constructor.
        ''' </summary>
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public x__Priv As Integer
        Public Recordset As System.Data.SqlClient.SqlDataReader
        ''' <summary>
        ''' Holds the reader opened by LoadOldRecord, or Nothing when no key was available.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        ' Message
        Public Property Message() As String
            Get
                ' Messages are kept in session so they survive a redirect and appear on the next
                ' page. ShowMessage clears each one after writing it.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter passes the current session entry and the new text to ew_AddMessage
                ' instead of assigning the value directly.
                ew_AddMessage(ew_Session("Travel_System_Centralized_Message"), v)
            End Set
        End Property

        ' Message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Failure_Message"), v)
            End Set
        End Property

        ' Message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Success_Message"), v)
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Handles three message kinds in a fixed order: general, success, failure. Each passes
            ' through Message_Showing, is written in a paragraph with its own CSS class only when
            ' non-empty, and then has its session entry cleared so it shows once.
            Dim sFailureMessage As String
            Dim sMessage As String
            sMessage = Message
            ' msg is passed ByRef, so the hook can rewrite the text or blank it to suppress
            ' output.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            Dim sSuccessMessage As String
            sSuccessMessage = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            sFailureMessage = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append "name=value" directly.
                ' With tokens on, it becomes page?t=<TableVar>&, and ExportPrintUrl becomes that
                ' plus export=print.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ClientContactType.UseTokenInUrl Then
                    sUrl &= "t=" & ClientContactType.TableVar & "&" ' Add page token
                End If
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            Dim sHeader As String = Me.PageHeader
            ' The header is passed ByRef, so the hook's changes decide what gets written.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">")
                ew_Write(sHeader)
                ew_Write("</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = Me.PageFooter
            ' Same as the header: the hook may replace the footer before the emptiness check.
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">")
                ew_Write(sFooter)
                ew_Write("</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With URL tokens on, a request belongs to this page only when its t value equals
            ' TableVar. A non-empty query-string t overrides the posted form value. Without
            ' tokens, every request is accepted.
            If ClientContactType.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Me.ObjForm IsNot Nothing Then
                    bPageRequest = (ClientContactType.TableVar = Me.ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (ClientContactType.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True ' assume page request
            End If
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As ClientContactTypelist
            Get
                ' m_ParentPage is set in the constructor to the outer page that created this
                ' worker.
                Return CType(m_ParentPage, ClientContactTypelist)
            End Get
        End Property

        '
        ' Table variable
        '
        Public Property ClientContactType() As cClientContactType
            Get
                ' Forwards to the parent page's field, so the table object is shared with anything
                ' else that reads it from the same parent page.
                Return Me.ParentPage.ClientContactType
            End Get
            Set(ByVal v As cClientContactType)
                Me.ParentPage.ClientContactType = v
            End Set
        End Property

        '
        ' Table variable
        '
        Public Property Users() As cUsers
            Get
                Return Me.ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                Me.ParentPage.Users = v
            End Set
        End Property

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Order matters here. The identity fields come first, then the language, table and
            ' user objects (created only if the parent has none), then the URLs. PageUrl reads
            ' ClientContactType, so the table object must exist before the URLs are built.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "ClientContactType_list"
            m_PageObjTypeName = "cClientContactType_list"

            ' Initialize language object
            If Me.Language Is Nothing Then
                Me.Language = New cLanguage(Me)
            End If

            ' Initialize table object
            If ClientContactType Is Nothing Then
                ClientContactType = New cClientContactType(Me)
            End If

            ' Initialize user table object
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If
            m_TableName = "ClientContactType"
            m_Table = ClientContactType
            ' m_Table and CurrentTable both point at the same table object that the rest of this
            ' class uses.
            CurrentTable = ClientContactType

            ' Initialize URLs
            ExportPrintUrl = PageUrl & "export=print"
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"
            ' Add, multi-delete and multi-update go to separate pages, unlike the inline and grid
            ' actions, which return to this page with an a= value.
            AddUrl = "ClientContactTypeadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "ClientContactTypedelete.aspx"
            MultiUpdateUrl = "ClientContactTypeupdate.aspx"

            ' Open connection
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()

            ' List options
            ListOptions = New cListOptions()

            ' Export options
            ExportOptions = New cListOptions()
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' Page init
        Public Sub Page_Init()
            ' Runs login, then permission load, then user ID, then export parameters, then
            ' options, then hooks. Each failed check saves the last URL and calls Page_Terminate
            ' with login.aspx. Response.Redirect with one argument ends the response, so later
            ' steps do not run after a failure.
            Security = New cAdvancedSecurity(Me)

            ' Check if logging in
            If (Not Security.IsLoggedIn) Then
                ' AutoLogin is attempted only when no user is logged in yet.
                Security.AutoLogin()
            End If

            ' Check if logged in
            If (Not Security.IsLoggedIn) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load Current User Level
            Security.TablePermission_Loading()
            ' Permissions are loaded for m_TableName, which is ClientContactType. The CanList
            ' check below depends on this step.
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            ' Login state is checked again after the user level load, before the list permission
            ' test.
            If (Not Security.IsLoggedIn) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load User ID
            Security.UserID_Loading()
            ' LoadUserID runs only for a logged-in user, between its loading and loaded hooks.
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ClientContactType.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                ClientContactType.Export = ew_Post("exporttype")
            Else
                ClientContactType.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = ClientContactType.Export ' Get export parameter, used in header
            gsExportFile = ClientContactType.TableVar ' Get export file, used in header
            Dim sContentType As String = IIf(ew_NotEmpty("utf-8"), ";charset=utf-8", "")

            ' Get grid add count
            Dim nGridAddCnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Values of zero or less leave GridAddRowCount unchanged.
            If nGridAddCnt > 0 Then ClientContactType.GridAddRowCount = nGridAddCnt

            ' Set up list options
            SetupListOptions()

            ' Setup export options
            SetupExportOptions()

            ' Global Page Loading event (in userfn9.vb)
            Me.ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup without navigation: an empty URL skips the redirect branch of
            ' Page_Terminate.
            Page_Terminate("")
        End Sub

        ' Page_Terminate
        Public Sub Page_Terminate(ByVal url As String)
            ' Hooks run first. Page_Redirecting can change the target through its ByRef argument.
            ' Then the connection, table and user objects are disposed, and the redirect happens
            ' only if a URL remains.
            Page_Unload()

            ' Global Page Unloaded event (in userfn9.vb)
            Me.ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()

            'Close Table objects
            ClientContactType.Dispose()

            'Close User object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clear discards buffered output so only the redirect is sent. Redirect with a
                ' single argument ends the response.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If

        End Sub

        ' Page main processing
        Public Sub Page_Main()
            ' Defaults are 20 rows per page and a RecRange of 10. DisplayRecs is replaced below
            ' from the stored RecordsPerPage when that value is valid.
            DisplayRecs = 20
            RecRange = 10
            RecCnt = 0

            ' Search filters
            Dim sFilter As String
            Dim sSrchAdvanced As String = ""
            Dim sSrchBasic As String = ""
            sFilter = ""

            ' Master/Detail
            DbMasterFilter = ""
            DbDetailFilter = ""

            ' Check for a "records per page" option
            If IsPageRequest() Then
                SetUpDisplayRecs()
                ResetCmd()

                ' Hide all options
                If ew_NotEmpty(ClientContactType.Export) OrElse ClientContactType.CurrentAction = "gridadd" OrElse ClientContactType.CurrentAction = "gridedit" Then
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If ClientContactType.RecordsPerPage = -1 OrElse ClientContactType.RecordsPerPage > 0 Then
                DisplayRecs = ClientContactType.RecordsPerPage
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build filter
            sFilter = ""
            ' (0=1) is never true, so the list matches no rows when list permission is missing.
            If Not Security.CanList() Then sFilter = "(0=1)" ' Filter all records
            ' The filter is built from the permission guard, the detail filter (empty here) and
            ' SearchWhere, combined through ew_AddFilter.
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Save query string to session
            ClientContactType.SessionWhere = sFilter
            ClientContactType.CurrentFilter = ""

        End Sub

        ' Set up number of records displayed per page
        Public Sub SetUpDisplayRecs()
            ' A numeric RecPerPage gives that count, "all" in any case gives -1, and anything else
            ' gives 20. Any supplied value also resets to record 1. For example, RecPerPage=50
            ' gives DisplayRecs 50 and StartRec 1.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If
                ClientContactType.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                ClientContactType.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up sort parameters
        Public Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' order names the field and ordertype gives the direction. UpdateSort is called
                ' for each sortable field, and the start resets to 1 so the new order begins on
                ' the first page.
                ClientContactType.CurrentOrder = ew_Get("order")
                ClientContactType.CurrentOrderType = ew_Get("ordertype")
                ClientContactType.UpdateSort(ClientContactType.TypeName) ' TypeName
                ClientContactType.UpdateSort(ClientContactType.Sort) ' Sort
                ClientContactType.UpdateSort(ClientContactType.Show) ' Show
                ClientContactType.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load Sort Order parameters
        Public Sub LoadSortOrder()
            ' The session ORDER BY is seeded from the table's default SqlOrderBy only when it is
            ' empty. After a resetsort clears it, the next load restores the default.
            Dim sOrderBy As String = ClientContactType.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" Then
                If ClientContactType.SqlOrderBy <> "" Then
                    sOrderBy = ClientContactType.SqlOrderBy
                    ClientContactType.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        ' Reset command
        ' - cmd=resetsort (Reset sort parameters)
        Public Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then

                ' Reset sorting order
                Dim sCmd As String = ew_Get("cmd")
                ' resetsort clears the session ORDER BY and each field's Sort marker. Any
                ' non-empty cmd, even an unknown one, still resets to the first record.
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    ClientContactType.SessionOrderBy = sOrderBy
                    ClientContactType.TypeName.Sort = ""
                    ClientContactType.Sort.Sort = ""
                    ClientContactType.Show.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                ClientContactType.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up list options
        Public Sub SetupListOptions()

            ' "view"
            Dim oListOpt As cListOption
            ' View, edit and delete get their visibility from permissions, are placed on the right
            ' of the row (OnLeft False), and are not wrapped. ListOptions_Load runs afterwards for
            ' extra options.
            oListOpt = ListOptions.Add("view")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanView()
            oListOpt.OnLeft = False

            ' "edit"
            oListOpt = ListOptions.Add("edit")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanEdit()
            oListOpt.OnLeft = False

            ' "delete"
            oListOpt = ListOptions.Add("delete")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanDelete()
            oListOpt.OnLeft = False

            ' Set up other options
            ListOptions_Load()
        End Sub

        ' Render list options
        Public Sub RenderListOptions()
            ' Runs per row and uses ViewUrl, EditUrl and DeleteUrl, so RenderRow must run for that
            ' row first. A body is filled only when the permission holds and Visible was not
            ' cleared by HideAllOptions.
            ListOptions.LoadDefault()
            Dim oListOpt As cListOption

            ' "view"
            oListOpt = ListOptions.GetItem("view")
            If Security.CanView() AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            oListOpt = ListOptions.GetItem("edit")
            If Security.CanEdit() AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            oListOpt = ListOptions.GetItem("delete")
            If Security.CanDelete() AndAlso oListOpt.Visible Then
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' Render list options (ext)
            RenderListOptionsExt()

            ' Call ListOptions_Rendered event
            ListOptions_Rendered()
        End Sub

        ' Render list options (ext)
        Public Sub RenderListOptionsExt()
        End Sub

        ' Set up starting record parameters
        Public Sub SetUpStartRec()
            ' Leaving when DisplayRecs is 0 avoids the integer division and Mod by DisplayRecs
            ' below.
            If DisplayRecs = 0 Then Exit Sub
            If IsPageRequest() Then ' Validate request

                ' Check for a START parameter
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    ClientContactType.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then

                    ' Check for a PageNo parameter
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' The product is computed as Long through 1L and then clamped, so a huge
                    ' pageno cannot overflow. For example, pageno 3 with 20 per page gives 41.
                    ' With TotalRecs 45, the last page starts at (44\20)*20+1 = 41, so pageno 5
                    ' (which gives 81) is lowered to 41.
                    StartRec = Math.Max(Math.Min((nPageNo - 1L) * DisplayRecs + 1, Integer.MaxValue), 0)
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    ClientContactType.StartRecordNumber = StartRec
                End If
            End If
            ' The stored value is re-read on every path, so the previous position persists when no
            ' parameter was given.
            StartRec = ClientContactType.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                ClientContactType.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                ClientContactType.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                ClientContactType.StartRecordNumber = StartRec
            End If
        End Sub

        ' Load recordset
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            ClientContactType.Recordset_Selecting(ClientContactType.CurrentFilter)

            ' Load list page SQL
            Dim sSql As String = ClientContactType.ListSQL

            ' Load recordset
            Dim dr As System.Data.SqlClient.SqlDataReader
            ' The count comes from SelectCountSQL first. If that throws, the list query is read
            ' through once to count the rows. If that reader has no rows, TotalRecs stays -1.
            TotalRecs = -1
            Try
                Dim sSqlCnt As String = ClientContactType.SelectCountSQL
                TotalRecs = Conn.ExecuteScalar(sSqlCnt)
            Catch
                TotalRecs = -1
            End Try
            dr = Conn.GetDataReader(sSql)
            If TotalRecs < 0 Then
                If dr IsNot Nothing AndAlso dr.HasRows Then ' Get record count
                    TotalRecs = 0
                    Do While dr.Read
                        TotalRecs += 1
                    Loop
                    ' A data reader is forward-only, so after counting it is closed and the query
                    ' runs again to return a reader positioned before the first row.
                    dr.Close()
                    dr = Conn.GetDataReader(sSql)
                End If
            End If

            ' Call Recordset Selected event
            ClientContactType.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row based on key values
        Public Function LoadRow() As Boolean
            Dim bResult As Boolean
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            ' The key filter may be changed by Row_Selecting before it becomes CurrentFilter and
            ' shapes ClientContactType.SQL.
            Dim sFilter As String = ClientContactType.KeyFilter

            ' Call Row Selecting event
            ClientContactType.Row_Selecting(sFilter)

            ' Load SQL based on filter
            ClientContactType.CurrentFilter = sFilter
            Dim sSql As String = ClientContactType.SQL
            ' Only the first row is loaded. Any exception yields False, and the Finally block
            ' always closes the temporary reader.
            Try
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read Then
                    bResult = False
                Else
                    LoadRowValues(dr) ' Load row values
                    bResult = True
                End If
            Catch
                bResult = False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return bResult
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub
            Dim objRow As System.Collections.Specialized.OrderedDictionary
            ' GetRow copies the reader's current row into an ordered dictionary, and Row_Selected
            ' sees it before the field values are assigned.
            objRow = Conn.GetRow(dr)
            ClientContactType.Row_Selected(objRow)

            ' Get the field contents
            ClientContactType.ClientContactTypeID.DbValue = objRow("ClientContactTypeID")
            ClientContactType.TypeName.DbValue = objRow("TypeName")
            ClientContactType.Sort.DbValue = objRow("Sort")
            ' Show is normalized to the strings "1" and "0". For example, a true bit becomes "1",
            ' which is what RenderRow compares against.
            ClientContactType.Show.DbValue = IIf(ew_ConvertToBool(objRow("Show")), "1", "0")
        End Sub

        ' Load old record
        Public Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key comes from the table object's GetKey. The function returns False only when
            ' that key is empty; with a key present it returns True whether or not a row was read.
            If ew_NotEmpty(ClientContactType.GetKey("ClientContactTypeID")) Then
                ClientContactType.ClientContactTypeID.CurrentValue = ClientContactType.GetKey("ClientContactTypeID") ' ClientContactTypeID
            Else
                bValidKey = False
            End If
            If bValidKey Then
                ClientContactType.CurrentFilter = ClientContactType.KeyFilter
                Dim sSql As String = ClientContactType.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        ' Render row values based on field settings
        Public Sub RenderRow()

            ' Initialize URLs
            ViewUrl = ClientContactType.ViewUrl
            EditUrl = ClientContactType.EditUrl
            InlineEditUrl = ClientContactType.InlineEditUrl
            CopyUrl = ClientContactType.CopyUrl
            InlineCopyUrl = ClientContactType.InlineCopyUrl
            DeleteUrl = ClientContactType.DeleteUrl

            ' Call Row_Rendering event
            ClientContactType.Row_Rendering()

            ' View row
            If ClientContactType.RowType = 1 Then

                ' TypeName
                ClientContactType.TypeName.ViewValue = ClientContactType.TypeName.CurrentValue
                ClientContactType.TypeName.ViewCustomAttributes = ""

                ' Sort
                ClientContactType.Sort.ViewValue = ClientContactType.Sort.CurrentValue
                ClientContactType.Sort.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(ClientContactType.Show.CurrentValue) = "1" Then
                    ClientContactType.Show.ViewValue = IIf(ClientContactType.Show.FldTagCaption(1) <> "", ClientContactType.Show.FldTagCaption(1), "Y")
                Else
                    ClientContactType.Show.ViewValue = IIf(ClientContactType.Show.FldTagCaption(2) <> "", ClientContactType.Show.FldTagCaption(2), "N")
                End If
                ClientContactType.Show.ViewCustomAttributes = ""

                ' TypeName
                ClientContactType.TypeName.LinkCustomAttributes = ""
                ClientContactType.TypeName.HrefValue = ""
                ClientContactType.TypeName.TooltipValue = ""

                ' Sort
                ClientContactType.Sort.LinkCustomAttributes = ""
                ClientContactType.Sort.HrefValue = ""
                ClientContactType.Sort.TooltipValue = ""

                ' Show
                ClientContactType.Show.LinkCustomAttributes = ""
                ClientContactType.Show.HrefValue = ""
                ClientContactType.Show.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If ClientContactType.RowType <> 6 Then
                ClientContactType.Row_Rendered()
            End If
        End Sub

        ' Setup export options
        Public Sub SetupExportOptions()

            ' Printer friendly
            Dim oListOpt As cListOption
            ' Only the printer-friendly link is visible. The other formats are built from the
            ' constructor URLs but start hidden.
            oListOpt = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Export to Excel
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False

            ' Export to Word
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False

            ' Export to Html
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False

            ' Export to Xml
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False

            ' Export to Csv
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False

            ' Export to Pdf
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False

            ' Export to Email
            oListOpt = ExportOptions.Add("email")
            ' The email option runs client-side script with the list form fClientContactTypelist
            ' instead of navigating to a URL.
            oListOpt.Body = "<a name=""emf_ClientContactType"" id=""emf_ClientContactType"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_ClientContactType',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fClientContactTypelist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export
            If ew_NotEmpty(ClientContactType.Export) OrElse ew_NotEmpty(ClientContactType.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Public Sub ExportPDF(ByVal html As String)
            ' Deletes temporary images, writes a plain notice, and ends the response, so no PDF is
            ' produced by this method.
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

#Region "Page Events"

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function
#End Region

#Region "Inline Methods"

        ' ListOptions Load event
        Public Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Public Sub ListOptions_Rendered()
        End Sub
#End Region

    End Class
End Class
