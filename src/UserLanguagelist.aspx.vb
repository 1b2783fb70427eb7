' Serves the list page for the UserLanguage table. The outer page class builds a nested list-page
' object on each load, runs its security and option setup, writes the header, runs the main
' processing, and disposes it on unload. The nested class keeps paging, sort and filter state in
' the table object (RecordsPerPage, StartRecordNumber, SessionOrderBy, SessionWhere) and updates
' that state from query-string parameters such as RecPerPage, cmd, order, start and pageno. Row
' helpers load one record into the table's field objects and show user IDs as full names.
' Messages, header and footer go through overridable hooks before they are written, and Page_Init
' must run before Page_Main because it creates the Security object that both Page_Main and the
' option setup read.
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class UserLanguagelist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Nested list-page object for the current request, created in Page_Load and disposed in
    ''' Page_Unload when it has been set.
    ''' </summary>
    Public UserLanguage_list As cUserLanguage_list

    '
    ' Class for List page
    '
    Public Class cUserLanguage_list
        Inherits AspNetMakerPage
        Implements IDisposable

        Dim RsWrk As ArrayList ' Array
        ''' <summary>
        ''' drWrk, sSqlWrk, sWhereWrk and sFilterWrk are scratch storage that RenderRow reuses, one
        ''' after another, for each user-name lookup, so their values only matter inside a single
        ''' lookup.
        ''' </summary>
        Dim drWrk As Data.Common.DbDataReader ' DataReader
        Dim sSqlWrk As String ' String
        Dim sWhereWrk As String ' String
        Dim sFilterWrk As String ' String
        Dim arwrk As String() ' Array
        Dim alwrk As ArrayList
        Dim odwrk As System.Collections.Specialized.OrderedDictionary
        Dim armultiwrk As String()

        ''' <summary>
        ''' Link targets for row actions and exports. The export, add, grid and multi-record URLs
        ''' are filled once in the constructor, while ViewUrl, EditUrl, CopyUrl, DeleteUrl and the
        ''' inline edit and copy URLs are refreshed for each row in RenderRow.
        ''' </summary>
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Paging state. DisplayRecs is records per page, where -1 means all. StartRec is the
        ''' 1-based first record on the page. TotalRecs is the count that LoadRecordset finds, or -1
        ''' when it cannot be determined.
        ''' </summary>
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public x__Priv As Integer
        Public Recordset As SqlDataReader
        ''' <summary>
        ''' Reader opened by LoadOldRecord for the record named by the stored UserLanguageID key;
        ''' set to Nothing when that key is empty.
        ''' </summary>
        Public OldRecordset As SqlDataReader
        Public Pager As Object

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' The getter reads the pending general message from session. The setter does not
                ' assign it directly; it passes the current session value and the new text to
                ' ew_AddMessage.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Message"), v)
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Message, but under a separate session key, so ShowMessage can write
        ''' failure text with its own CSS class.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Failure_Message"), v)
            End Set
        End Property

        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Success_Message"), v)
            End Set
        End Property

        ''' <summary>
        ''' Writes the three session messages in a fixed order: general, success, failure. Each is
        ''' first passed by reference to Message_Showing so the hook can change or blank it. A
        ''' session slot is cleared only when its text was written, so a message blanked by the hook
        ''' is left in session.
        ''' </summary>
        Public Sub ShowMessage()
            Dim sFailureMessage As String
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sFailureMessage = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' Builds the base URL with a trailing separator so callers only append name=value.
                ' With token URLs on and a TableVar of X, the result is the current page followed
                ' by ?t=X&, and the print export URL then ends in t=X&export=print.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If UserLanguage.UseTokenInUrl Then sUrl = sUrl & "t=" & UserLanguage.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' The header text is passed by reference to Page_DataRendering, so the hook can set or
            ' replace it. Nothing is written when the text is empty afterwards.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Same flow as the header, but the footer goes through Page_DataRendered.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ''' <summary>
        ''' Decides whether the request is aimed at this table. With token URLs off, the answer is
        ''' always True. Otherwise the t value must equal TableVar: a non-empty query-string t
        ''' overrides the posted form value, and when neither is present the result stays False.
        ''' </summary>
        Public Function IsPageRequest() As Boolean
            If UserLanguage.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not (Me.ObjForm Is Nothing) Then
                    bPageRequest = (UserLanguage.TableVar = Me.ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then bPageRequest = (UserLanguage.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        '
        ' Page properties
        '
        Public Shadows ReadOnly Property AspNetPage() As UserLanguagelist ' Page
            Get
                Return m_ParentPage
            End Get
        End Property

        ' UserLanguage
        Public Shadows Property UserLanguage() As cUserLanguage
            Get
                ' The table object lives on the parent page and is shared with it. The constructor
                ' creates one only when the parent does not have one yet.
                Return ParentPage.UserLanguage
            End Get
            Set(ByVal v As cUserLanguage)
                ParentPage.UserLanguage = v
            End Set
        End Property

        ' Users
        Public Shadows Property Users() As cUsers
            Get
                ' The Users table object is also held by the parent, and Page_Terminate disposes
                ' it together with UserLanguage.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Class constructor
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The parent is saved before the table objects are checked, because the UserLanguage
            ' and Users properties reach them through ParentPage.
            m_ParentPage = APage ' Save parent
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "UserLanguage_list"
            m_PageObjTypeName = "cUserLanguage_list"

            ' Initialize language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Table object (UserLanguage)
            If UserLanguage Is Nothing Then UserLanguage = New cUserLanguage(Me)

            ' Table object (Users)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Initialize table object
            m_TableName = "UserLanguage"

            ' Set table object
            m_Table = UserLanguage
            CurrentTable = UserLanguage

            ' Export options
            ExportPrintUrl = PageUrl & "export=print"
            ' Every export URL is built on PageUrl, so the t token, when used, comes before
            ' export=..., the value that Page_Init later reads back with ew_Get.
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Add, multi-delete and multi-update go to their own pages. Inline add and grid
            ' add/edit reuse this page and carry the mode in an a= parameter.
            AddUrl = "UserLanguageadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "UserLanguagedelete.aspx"
            MultiUpdateUrl = "UserLanguageupdate.aspx"

            ' Initialize
            If Conn Is Nothing Then Conn = New cConnection()

            ' List options
            ListOptions = New cListOptions

            ' Export options
            ExportOptions = New cListOptions
            ' Export links are rendered inside span elements and separated by two non-breaking
            ' spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' 
        '  Initialize page object
        '
        Sub Page_Init()
            ' Security
            Security = New cAdvancedSecurity(Me)

            ' Check if login required
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' After an auto-login attempt, a user who is still not logged in has the current URL
            ' saved and is sent to login.aspx through Page_Terminate. That call also disposes the
            ' connection and the table objects.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load User Level
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            ' The login test is repeated after the user level has been loaded. A user without list
            ' permission for this table is also saved and sent to login.aspx.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load User ID
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, but the loading and loaded hooks
            ' around it fire in every case.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' The export type is taken from the query string first and from a posted
                ' exporttype field second. Only a normal, non-export request records the current
                ' URL as the export return target.
                UserLanguage.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                UserLanguage.Export = ew_Post("exporttype")
            Else
                UserLanguage.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = UserLanguage.Export ' Get export parameter, used in header

            gsExportFile = UserLanguage.TableVar ' Get export file, used in header
            Dim sContentType As String = IIf(ew_NotEmpty("utf-8"), ";charset=utf-8", "")

            ' Get grid add count
            Dim gridaddcnt As Int32 = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' gridaddcnt only changes GridAddRowCount when it converts to a positive number. A
            ' count that converts to 0 or less leaves the table's setting as it was.
            If gridaddcnt > 0 Then UserLanguage.GridAddRowCount = gridaddcnt

            ' Set up list options
            SetupListOptions()

            ' Setup export options
            SetupExportOptions()

            ' The parent's loading hook runs after the list and export options exist and before
            ' this object's Page_Load hook.
            ParentPage.Page_Loading()

            ' Load Page
            Page_Load()
        End Sub

        '
        '  Page_Terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing runs the same teardown as a redirect, but with an empty URL, so no
            ' redirect takes place.
            Page_Terminate("")
        End Sub

        ''' <summary>
        ''' Teardown order: the unload hooks run first, then Page_Redirecting, which may change the
        ''' target by reference. The connection and both table objects are disposed next, and only
        ''' after that is the response cleared and redirected.
        ''' </summary>
        Sub Page_Terminate(ByVal url As String)
            Page_Unload()
            ParentPage.Page_Unloaded()

            Dim sUrl As String = url
            Page_Redirecting(sUrl)

            ' Close connection
            Conn.Dispose()

            ' Close recordsets
            UserLanguage.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sUrl) Then
                HttpContext.Current.Response.Clear()
                ' Response.Redirect with a single argument ends the response. Code after a
                ' redirecting Page_Terminate call, for example the rest of Page_Init, therefore
                ' does not run for that request.
                HttpContext.Current.Response.Redirect(sUrl)
            End If
        End Sub

        '
        ' Page main processing
        '
        Sub Page_Main()

            ' Paging variables
            DisplayRecs = 20 ' Load default
            RecRange = 10
            RecCnt = 0

            ' Filter variables
            Dim sFilter As String
            Dim sWrkFilter As String = ""
            Dim sWrkSrchSql As String = ""
            sFilter = ""

            ' Master/Detail
            DbMasterFilter = "" ' Get master filter
            DbDetailFilter = "" ' Get detail filter

            ' Set up filter
            If IsPageRequest() Then

                ' Records-per-page and reset commands are handled before sorting. A request that
                ' carries both cmd=resetsort and an order parameter has the reset applied first
                ' and the new order processed after it.
                SetUpDisplayRecs()

                ' Reset search criteria
                ResetCmd()

                ' Hide all options
                If ew_NotEmpty(UserLanguage.Export) OrElse UserLanguage.CurrentAction = "gridadd" OrElse UserLanguage.CurrentAction = "gridedit" Then
                    ' Row action links and export links are all hidden while an export is running
                    ' or while the page is in grid add or grid edit mode.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If UserLanguage.RecordsPerPage = -1 OrElse UserLanguage.RecordsPerPage > 0 Then
                ' The saved setting is used when it is -1 (all) or positive, and 0 or other
                ' negative values fall back to 20. For example, after RecPerPage=all has stored
                ' -1, later requests keep showing all records without the parameter.
                DisplayRecs = UserLanguage.RecordsPerPage
            Else
                DisplayRecs = 20
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build filter
            sFilter = ""
            ' The filter is built with ew_AddFilter starting from an empty string. Without list
            ' permission it starts as (0=1), which no row satisfies, so any further conditions
            ' cannot bring rows back.
            If Not Security.CanList Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Save parms to Session
            UserLanguage.SessionWhere = sFilter
            ' The combined filter is stored as SessionWhere, while CurrentFilter is cleared.
            ' LoadRecordset's selecting event therefore receives an empty current filter.
            UserLanguage.CurrentFilter = ""
        End Sub

        ' Set up number of records displayed per page
        Sub SetUpDisplayRecs()
            ' RecPerPage rules: a numeric value is used as given, "all" in any case becomes -1,
            ' and other text falls back to 20. Any supplied value is saved to the table and paging
            ' restarts at record 1. Nothing changes when the parameter is absent.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' View all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If
                UserLanguage.RecordsPerPage = DisplayRecs ' Save to Session
                StartRec = 1 ' Reset start record counter
                UserLanguage.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up sorting order
        Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' order and ordertype are stored on the table, and then each sortable field object
                ' is offered the new order through UpdateSort.
                UserLanguage.CurrentOrder = ew_Get("order")
                UserLanguage.CurrentOrderType = ew_Get("ordertype")

                ' Field LanguageCode
                UserLanguage.UpdateSort(UserLanguage.LanguageCode)
                ' Field UserID
                UserLanguage.UpdateSort(UserLanguage.UserID)
                ' A change of sort sends the listing back to the first record.
                UserLanguage.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load Sorting Order
        Sub LoadSortOrder()
            ' The table's default ORDER BY is used only when the session holds none. It is then
            ' saved, so later requests reuse it from session.
            Dim sOrderBy As String = UserLanguage.SessionOrderBy
            If sOrderBy = "" Then
                If UserLanguage.SqlOrderBy <> "" Then
                    sOrderBy = UserLanguage.SqlOrderBy
                    UserLanguage.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        ' Reset command
        ' - cmd=reset (Reset search parameters)
        ' - cmd=resetall (Remove all search parameters)
        ' - cmd=resetsort (Reset sort parameters)
        Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then
                ' Any non-empty cmd resets the start position to record 1. Only resetsort,
                ' compared without case, also clears the saved ORDER BY and the Sort value of both
                ' fields.
                Dim sCmd As String = ew_Get("cmd")

                ' Reset sort criteria
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    UserLanguage.SessionOrderBy = sOrderBy

                    ' Field LanguageCode
                    UserLanguage.LanguageCode.Sort = ""
                    ' Field UserID
                    UserLanguage.UserID.Sort = ""
                End If
                StartRec = 1 ' Reset start position
                UserLanguage.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up list options
        Sub SetupListOptions()

            ' "view"
            Dim oListOpt As cListOption = ListOptions.Add("view")
            ' Each row option is visible only when the user holds the matching permission, and
            ' OnLeft is False for all three.
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanView
            oListOpt.OnLeft = False

            ' "edit"
            oListOpt = ListOptions.Add("edit")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanEdit
            oListOpt.OnLeft = False

            ' "delete"
            oListOpt = ListOptions.Add("delete")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanDelete
            oListOpt.OnLeft = False

            ' Set up list options (extensions)
            ListOptions_Load()
        End Sub

        ' Render list options
        Sub RenderListOptions()
            ' Defaults are reloaded first. Each link body is then filled only when both the
            ' permission and the option's Visible flag allow it. The hrefs come from the per-row
            ' URLs set in RenderRow, so RenderRow must run for the current row before this method.
            ListOptions.LoadDefault()

            ' "view"
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                Dim oListOpt As cListOption = ListOptions.GetItem("view")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                Dim oListOpt As cListOption = ListOptions.GetItem("edit")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                Dim oListOpt As cListOption = ListOptions.GetItem("delete")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            RenderListOptionsExt()

            ' Call ListOptions_Rendered event
            ListOptions_Rendered()
        End Sub

        ' Render list options (extensions)
        Sub RenderListOptionsExt()
        End Sub

        ' Set up starting record parameters
        Sub SetUpStartRec()

            ' Exit if DisplayRecs = 0
            If DisplayRecs = 0 Then Exit Sub
            ' For a request aimed at this table, a numeric start parameter takes precedence over
            ' pageno. Either value is saved to the table as the start record.
            If IsPageRequest() Then ' Validate request

                ' Check for a START parameter
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    UserLanguage.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim nPageNo As Int32 = ew_ConvertToInt(ew_Get("pageno"))
                    ' pageno is turned into the first record of that page using Long arithmetic,
                    ' limited to the range 0 to Integer.MaxValue, then capped at the last page's
                    ' first record. With DisplayRecs 20 and TotalRecs 45, pageno 5 gives
                    ' (5-1)*20+1 = 81, which is above ((45-1)\20)*20+1 = 41, so StartRec becomes
                    ' 41. pageno 0 gives -19, which is clamped to 0 and then set to 1.
                    StartRec = Math.Max(Math.Min((nPageNo - 1L) * DisplayRecs + 1, Integer.MaxValue), 0)
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    UserLanguage.StartRecordNumber = StartRec
                End If
            End If

            ' Check if correct start record counter
            StartRec = UserLanguage.StartRecordNumber
            ' The stored start is normalised whatever its source, using TotalRecs, which
            ' LoadRecordset must already have set. A value of 0 or less becomes 1, a value above
            ' TotalRecs jumps to the last page's first record, and a value inside a page snaps
            ' back to that page's start. With DisplayRecs 20 and a stored 27, (27-1) Mod 20 = 6,
            ' so StartRec becomes (26\20)*20+1 = 21.
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                UserLanguage.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                UserLanguage.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                UserLanguage.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load Recordset
        ' 
        Function LoadRecordset() As SqlDataReader

            ' Call Recordset Selecting event
            UserLanguage.Recordset_Selecting(UserLanguage.CurrentFilter)

            ' Load list page SQL
            Dim sSql As String = UserLanguage.ListSQL
            Dim dr As System.Data.SqlClient.SqlDataReader
            ' TotalRecs starts at -1, meaning unknown. The count query runs first, and any
            ' failure, including the CInt conversion of its result, leaves the value at -1.
            TotalRecs = -1
            Try
                Dim sCnt As String = UserLanguage.SelectCountSQL
                TotalRecs = CInt(Conn.ExecuteScalar(sCnt)) 'SELECT Count(*) of total rows
            Catch
                TotalRecs = -1
            End Try
            dr = Conn.GetDataReader(sSql)
            ' When the count query failed, the rows are counted by reading the whole reader. That
            ' reader is then closed and the list query is run again, so the caller receives an
            ' unread reader. If the reader is Nothing or has no rows, TotalRecs stays -1.
            If TotalRecs < 0 Then
                If (Not dr Is Nothing) AndAlso dr.HasRows Then
                    TotalRecs = 0
                    Do While dr.Read()
                        TotalRecs += 1
                    Loop
                    dr.Close()
                    dr = Conn.GetDataReader(sSql)
                End If
            End If

            ' Call Recordset Selected event
            UserLanguage.Recordset_Selected(dr)

            Return dr
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean

            ' Call Row Selecting event
            Dim sFilter As String = UserLanguage.KeyFilter
            ' The key filter is passed by reference to Row_Selecting, so the hook can change it
            ' before it becomes CurrentFilter and shapes UserLanguage.SQL.
            UserLanguage.Row_Selecting(sFilter)

            ' Load SQL based on filter
            UserLanguage.CurrentFilter = sFilter
            Dim sSql As String = UserLanguage.SQL
            Dim res As Boolean
            Dim rs As SqlDataReader = Nothing
            ' Returns True only when a row was read and loaded. Any exception during the query or
            ' the load gives False, and the Finally block closes the temporary reader in every
            ' case.
            Try
                rs = Conn.GetTempDataReader(sSql)
                If rs.Read Then
                    LoadRowValues(rs) ' Load row values
                    res = True
                Else
                    res = False ' Return false
                End If
            Catch
                res = False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return res
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlDataReader)
            Dim objRow As System.Collections.Specialized.OrderedDictionary
            If dr Is Nothing Then
                Exit Sub
            End If
            ' The current row is fetched as an ordered dictionary read by column name.
            ' Row_Selected sees it before each field object receives its DbValue from it.
            objRow = Conn.GetRow(dr)

            ' Call Row Selected event
            UserLanguage.Row_Selected(objRow)

            ' UserLanguageID
            UserLanguage.UserLanguageID.DbValue = objRow("UserLanguageID")

            ' CompanyID
            UserLanguage.CompanyID.DbValue = objRow("CompanyID")

            ' LanguageCode
            UserLanguage.LanguageCode.DbValue = objRow("LanguageCode")

            ' UserID
            UserLanguage.UserID.DbValue = objRow("UserID")

            ' UserID_Add
            UserLanguage.UserID_Add.DbValue = objRow("UserID_Add")

            ' Date_Add
            UserLanguage.Date_Add.DbValue = objRow("Date_Add")

            ' UserID_Edit
            UserLanguage.UserID_Edit.DbValue = objRow("UserID_Edit")

            ' Date_Edit
            UserLanguage.Date_Edit.DbValue = objRow("Date_Edit")
        End Sub

        ' Load old record
        Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' An empty UserLanguageID from GetKey makes the key invalid, so no query runs and
            ' OldRecordset is set to Nothing.
            If ew_NotEmpty(UserLanguage.GetKey("UserLanguageID")) Then
                UserLanguage.UserLanguageID.CurrentValue = UserLanguage.GetKey("UserLanguageID") ' UserLanguageID
            Else
                bValidKey = False
            End If

            ' Load old record
            If bValidKey Then
                UserLanguage.CurrentFilter = UserLanguage.KeyFilter
                Dim sSql As String = UserLanguage.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                ' The result follows bValidKey. A valid key returns True even when no row is read,
                ' and only an empty key returns False.
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Initialize
            ViewUrl = UserLanguage.ViewUrl
            ' Per-row link targets are read from the table object for the record now loaded, and
            ' RenderListOptions uses them afterwards.
            EditUrl = UserLanguage.EditUrl
            InlineEditUrl = UserLanguage.InlineEditUrl
            CopyUrl = UserLanguage.CopyUrl
            InlineCopyUrl = UserLanguage.InlineCopyUrl
            DeleteUrl = UserLanguage.DeleteUrl

            ' Call Row_Rendering event
            UserLanguage.Row_Rendering()

            ' Only RowType 1 fills the view values. Other row types get just the Row_Rendered call
            ' below, and type 6 skips that as well.
            If UserLanguage.RowType = 1 Then ' View row

                ' LanguageCode
                UserLanguage.LanguageCode.ViewValue = UserLanguage.LanguageCode.CurrentValue
                UserLanguage.LanguageCode.ViewCustomAttributes = ""

                ' UserID
                If ew_NotEmpty(UserLanguage.UserID.CurrentValue) Then
                    ' A non-empty UserID is shown as the matching FullName from dbo.Users. The ID
                    ' goes through ew_AdjustSql before it is placed in the filter. When no user
                    ' matches, the raw ID is shown, and an empty ID displays as DBNull.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    ' sWhereWrk has just been emptied, so this always yields WHERE ([UserID] =
                    ' value). For an adjusted value of 7, the query is SELECT [FullName] FROM
                    ' [dbo].[Users] WHERE ([UserID] = 7) ORDER BY [FullName] Asc.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [FullName] Asc"
                    ' Only the first returned row is used. The shared temporary reader is closed
                    ' before the next lookup opens it again.
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID.ViewValue = UserLanguage.UserID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(UserLanguage.UserID_Add.CurrentValue) Then
                    ' Same lookup for the user who added the record, but without an ORDER BY
                    ' clause.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID_Add.ViewValue = UserLanguage.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID_Add.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                UserLanguage.Date_Add.ViewValue = UserLanguage.Date_Add.CurrentValue
                ' The raw date is placed in ViewValue and then replaced by the ew_FormatDateTime
                ' result using format 11.
                UserLanguage.Date_Add.ViewValue = ew_FormatDateTime(UserLanguage.Date_Add.ViewValue, 11)
                UserLanguage.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(UserLanguage.UserID_Edit.CurrentValue) Then
                    ' Same lookup for the user who last edited the record, also without an ORDER
                    ' BY clause.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UserLanguage.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        UserLanguage.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        UserLanguage.UserID_Edit.ViewValue = UserLanguage.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UserLanguage.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                UserLanguage.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                UserLanguage.Date_Edit.ViewValue = UserLanguage.Date_Edit.CurrentValue
                UserLanguage.Date_Edit.ViewValue = ew_FormatDateTime(UserLanguage.Date_Edit.ViewValue, 11)
                UserLanguage.Date_Edit.ViewCustomAttributes = ""

                ' LanguageCode
                UserLanguage.LanguageCode.LinkCustomAttributes = ""
                ' Only LanguageCode and UserID get link, href and tooltip settings, and all of
                ' them are set to empty strings.
                UserLanguage.LanguageCode.HrefValue = ""
                UserLanguage.LanguageCode.TooltipValue = ""

                ' UserID
                UserLanguage.UserID.LinkCustomAttributes = ""
                UserLanguage.UserID.HrefValue = ""
                UserLanguage.UserID.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If UserLanguage.RowType <> 6 Then ' Not aggregate init row
                UserLanguage.Row_Rendered()
            End If
        End Sub

        ' Set up export options
        Sub SetupExportOptions()
            Dim oListOpt As cListOption

            ' Printer friendly
            oListOpt = ExportOptions.Add("print")
            ' Only the print link starts visible. The other formats and email are added hidden,
            ' and all of them are hidden again below during an export or when any current action
            ' is set.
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
            ' The email option does not navigate. Its click handler opens a client-side dialog
            ' bound to the fUserLanguagelist form.
            oListOpt.Body = "<a name=""emf_UserLanguage"" id=""emf_UserLanguage"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_UserLanguage',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fUserLanguagelist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export/action
            If ew_NotEmpty(UserLanguage.Export) OrElse ew_NotEmpty(UserLanguage.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        Sub ExportPDF(html As String) ' Export PDF
            ' Temporary images are removed, a fixed text is written in place of a PDF, and the
            ' response is ended.
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        ' Page Load event
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' Type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Render event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Return error message in CustomError
            Return True
        End Function

        ' ListOptions Load event
        Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Sub ListOptions_Rendered()
        End Sub
    End Class

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Page init
        UserLanguage_list = New cUserLanguage_list(Me)
        ' Fixed order: construct, assign CurrentPage, run Page_Init (security, options, possible
        ' redirect), turn on buffering, write the header, then run Page_Main. A redirect in
        ' Page_Init ends the response before the header is written.
        CurrentPage = UserLanguage_list

        ' Page init
        UserLanguage_list.Page_Init()

        ' Set buffer output
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        UserLanguage_list.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The check is needed because the list object is only created in Page_Load. Dispose calls
        ' Page_Terminate with no URL, which disposes the connection and table objects without
        ' redirecting.
        If Not UserLanguage_list Is Nothing Then
            UserLanguage_list.Dispose()
        End If
    End Sub
End Class
