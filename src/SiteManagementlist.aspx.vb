Partial Public Class SiteManagementlist
    Inherits AspNetMaker9_Travel_System_Centralized

    Public SiteManagement_list As cSiteManagement_list

    ' Page_Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        SiteManagement_list = New cSiteManagement_list(Me)

        ' Global page object
        CurrentPage = SiteManagement_list

        ' Page init (after object created)
        SiteManagement_list.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        SiteManagement_list.Page_Main()
    End Sub

    ' Page_Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose runs Page_Terminate with an empty URL: clean-up only, no redirect.
        If SiteManagement_list IsNot Nothing Then
            SiteManagement_list.Dispose()
        End If
    End Sub

    Public Class cSiteManagement_list
        Inherits AspNetMakerPage
        Implements System.IDisposable

        ' Page URLs
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""

        ' Export URLs
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""

        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Display records per page
        Public DisplayRecs As Integer

        ' Start record, stop record, total records
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer

        ' Global search (no search on this page)
        Public SearchWhere As String = ""

        ' Record count
        Public RecCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0

        ' List options
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        ' Message
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Message"), v)
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Failure_Message"), v)
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ew_AddMessage(ew_Session("Travel_System_Centralized_Success_Message"), v)
            End Set
        End Property

        ' Show message (each message shows once, then is cleared)
        Public Sub ShowMessage()
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            Dim sFailureMessage As String = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        ' Page URL (ends in "?" or "&")
        Public ReadOnly Property PageUrl() As String
            Get
                Dim sUrl As String = ew_CurrentPage() & "?"
                If SiteManagement.UseTokenInUrl Then
                    sUrl &= "t=" & SiteManagement.TableVar & "&" ' Add page token
                End If
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            Dim sHeader As String = Me.PageHeader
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
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">")
                ew_Write(sFooter)
                ew_Write("</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            If SiteManagement.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Me.ObjForm IsNot Nothing Then
                    bPageRequest = (SiteManagement.TableVar = Me.ObjForm.GetValue("t"))
                End If
                ' A query-string "t" overrides the posted one
                If ew_Get("t") <> "" Then
                    bPageRequest = (SiteManagement.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True ' assume page request
            End If
        End Function

        '
        ' Table variable
        '
        Public Property SiteManagement() As cSiteManagement
            Get
                Return Me.ParentPage.SiteManagement
            End Get
            Set(ByVal v As cSiteManagement)
                Me.ParentPage.SiteManagement = v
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
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "SiteManagement_list"
            m_PageObjTypeName = "cSiteManagement_list"

            ' Initialize language object
            If Me.Language Is Nothing Then
                Me.Language = New cLanguage(Me)
            End If

            ' Initialize table object
            If SiteManagement Is Nothing Then
                SiteManagement = New cSiteManagement(Me)
            End If

            ' Initialize user table object
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If
            m_TableName = "SiteManagement"
            m_Table = SiteManagement
            CurrentTable = SiteManagement

            ' Initialize URLs
            ExportPrintUrl = PageUrl & "export=print"
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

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
            Security = New cAdvancedSecurity(Me)

            ' Check if logging in
            If (Not Security.IsLoggedIn) Then
                Security.AutoLogin()
            End If

            ' Check if logged in (Page_Terminate redirects and ends the response)
            If (Not Security.IsLoggedIn) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load Current User Level
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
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
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                SiteManagement.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                SiteManagement.Export = ew_Post("exporttype")
            Else
                SiteManagement.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = SiteManagement.Export ' Get export parameter, used in header
            gsExportFile = SiteManagement.TableVar ' Get export file, used in header

            ' Get grid add count
            Dim nGridAddCnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            If nGridAddCnt > 0 Then SiteManagement.GridAddRowCount = nGridAddCnt

            ' Set up list options
            SetupListOptions()

            ' Setup export options
            SetupExportOptions()

            ' Global Page Loading event
            Me.ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ' Page_Terminate (an empty URL releases resources without redirecting)
        Public Sub Page_Terminate(ByVal url As String)
            Page_Unload()

            ' Global Page Unloaded event
            Me.ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()

            'Close Table objects
            SiteManagement.Dispose()

            'Close User object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If

        End Sub

        ' Page main processing
        Public Sub Page_Main()
            DisplayRecs = 20
            RecCnt = 0

            ' Search filters
            Dim sFilter As String = ""

            ' Check for a "records per page" option
            If IsPageRequest() Then
                SetUpDisplayRecs()
                ResetCmd()

                ' Hide all options
                If ew_NotEmpty(SiteManagement.Export) OrElse SiteManagement.CurrentAction = "gridadd" OrElse SiteManagement.CurrentAction = "gridedit" Then
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If SiteManagement.RecordsPerPage = -1 OrElse SiteManagement.RecordsPerPage > 0 Then
                DisplayRecs = SiteManagement.RecordsPerPage
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build filter
            If Not Security.CanList() Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, SearchWhere)

            ' Save query string to session
            SiteManagement.SessionWhere = sFilter
            SiteManagement.CurrentFilter = ""

        End Sub

        ' Set up number of records displayed per page ("all" is stored as -1)
        Public Sub SetUpDisplayRecs()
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
                SiteManagement.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                SiteManagement.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up sort parameters
        Public Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                SiteManagement.CurrentOrder = ew_Get("order")
                SiteManagement.CurrentOrderType = ew_Get("ordertype")
                SiteManagement.UpdateSort(SiteManagement.TitleEN) ' TitleEN
                SiteManagement.UpdateSort(SiteManagement.TitleAR) ' TitleAR
                SiteManagement.UpdateSort(SiteManagement.ViewsEN) ' ViewsEN
                SiteManagement.UpdateSort(SiteManagement.ViewsAR) ' ViewsAR
                SiteManagement.UpdateSort(SiteManagement.SortEN) ' SortEN
                SiteManagement.UpdateSort(SiteManagement.SortAR) ' SortAR
                SiteManagement.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load Sort Order parameters (table default when the session holds none)
        Public Sub LoadSortOrder()
            Dim sOrderBy As String = SiteManagement.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" Then
                If SiteManagement.SqlOrderBy <> "" Then
                    sOrderBy = SiteManagement.SqlOrderBy
                    SiteManagement.SessionOrderBy = sOrderBy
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
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    SiteManagement.SessionOrderBy = sOrderBy
                    SiteManagement.TitleEN.Sort = ""
                    SiteManagement.TitleAR.Sort = ""
                    SiteManagement.ViewsEN.Sort = ""
                    SiteManagement.ViewsAR.Sort = ""
                    SiteManagement.SortEN.Sort = ""
                    SiteManagement.SortAR.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                SiteManagement.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up list options
        Public Sub SetupListOptions()

            ' "view"
            Dim oListOpt As cListOption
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

            ' Call ListOptions_Rendered event
            ListOptions_Rendered()
        End Sub

        ' Set up starting record parameters
        Public Sub SetUpStartRec()
            If DisplayRecs = 0 Then Exit Sub
            If IsPageRequest() Then ' Validate request

                ' Check for a START parameter
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    SiteManagement.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then

                    ' Check for a PageNo parameter
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    StartRec = Math.Max(Math.Min((nPageNo - 1L) * DisplayRecs + 1, Integer.MaxValue), 0)
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    SiteManagement.StartRecordNumber = StartRec
                End If
            End If
            StartRec = SiteManagement.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                SiteManagement.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                SiteManagement.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                SiteManagement.StartRecordNumber = StartRec
            End If
        End Sub

        ' Load recordset
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            SiteManagement.Recordset_Selecting(SiteManagement.CurrentFilter)

            ' Load list page SQL
            Dim sSql As String = SiteManagement.ListSQL

            ' Load recordset
            Dim dr As System.Data.SqlClient.SqlDataReader
            TotalRecs = -1
            Try
                Dim sSqlCnt As String = SiteManagement.SelectCountSQL
                TotalRecs = Conn.ExecuteScalar(sSqlCnt)
            Catch
                TotalRecs = -1
            End Try
            dr = Conn.GetDataReader(sSql)
            If TotalRecs < 0 Then
                ' Count failed: count by reading, then reopen the reader
                If dr IsNot Nothing AndAlso dr.HasRows Then ' Get record count
                    TotalRecs = 0
                    Do While dr.Read
                        TotalRecs += 1
                    Loop
                    dr.Close()
                    dr = Conn.GetDataReader(sSql)
                End If
            End If

            ' Call Recordset Selected event
            SiteManagement.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub
            Dim objRow As System.Collections.Specialized.OrderedDictionary
            objRow = Conn.GetRow(dr)
            SiteManagement.Row_Selected(objRow)

            ' Get the field contents
            SiteManagement.SiteManagementID.DbValue = objRow("SiteManagementID")
            SiteManagement.TitleEN.DbValue = objRow("TitleEN")
            SiteManagement.TitleAR.DbValue = objRow("TitleAR")
            SiteManagement.ViewsEN.DbValue = objRow("ViewsEN")
            SiteManagement.ViewsAR.DbValue = objRow("ViewsAR")
            SiteManagement.SortEN.DbValue = objRow("SortEN")
            SiteManagement.SortAR.DbValue = objRow("SortAR")
        End Sub

        ' Render row values based on field settings
        Public Sub RenderRow()

            ' Initialize URLs
            ViewUrl = SiteManagement.ViewUrl
            EditUrl = SiteManagement.EditUrl
            DeleteUrl = SiteManagement.DeleteUrl

            ' Call Row_Rendering event
            SiteManagement.Row_Rendering()

            ' View row
            If SiteManagement.RowType = 1 Then

                ' TitleEN
                SiteManagement.TitleEN.ViewValue = SiteManagement.TitleEN.CurrentValue
                SiteManagement.TitleEN.ViewCustomAttributes = ""

                ' TitleAR
                SiteManagement.TitleAR.ViewValue = SiteManagement.TitleAR.CurrentValue
                SiteManagement.TitleAR.ViewCustomAttributes = ""

                ' ViewsEN
                SiteManagement.ViewsEN.ViewValue = SiteManagement.ViewsEN.CurrentValue
                SiteManagement.ViewsEN.ViewCustomAttributes = ""

                ' ViewsAR
                SiteManagement.ViewsAR.ViewValue = SiteManagement.ViewsAR.CurrentValue
                SiteManagement.ViewsAR.ViewCustomAttributes = ""

                ' SortEN
                SiteManagement.SortEN.ViewValue = SiteManagement.SortEN.CurrentValue
                SiteManagement.SortEN.ViewCustomAttributes = ""

                ' SortAR
                SiteManagement.SortAR.ViewValue = SiteManagement.SortAR.CurrentValue
                SiteManagement.SortAR.ViewCustomAttributes = ""

                ' TitleEN
                SiteManagement.TitleEN.LinkCustomAttributes = ""
                SiteManagement.TitleEN.HrefValue = ""
                SiteManagement.TitleEN.TooltipValue = ""

                ' TitleAR
                SiteManagement.TitleAR.LinkCustomAttributes = ""
                SiteManagement.TitleAR.HrefValue = ""
                SiteManagement.TitleAR.TooltipValue = ""

                ' ViewsEN
                SiteManagement.ViewsEN.LinkCustomAttributes = ""
                SiteManagement.ViewsEN.HrefValue = ""
                SiteManagement.ViewsEN.TooltipValue = ""

                ' ViewsAR
                SiteManagement.ViewsAR.LinkCustomAttributes = ""
                SiteManagement.ViewsAR.HrefValue = ""
                SiteManagement.ViewsAR.TooltipValue = ""

                ' SortEN
                SiteManagement.SortEN.LinkCustomAttributes = ""
                SiteManagement.SortEN.HrefValue = ""
                SiteManagement.SortEN.TooltipValue = ""

                ' SortAR
                SiteManagement.SortAR.LinkCustomAttributes = ""
                SiteManagement.SortAR.HrefValue = ""
                SiteManagement.SortAR.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If SiteManagement.RowType <> 6 Then
                SiteManagement.Row_Rendered()
            End If
        End Sub

        ' Setup export options (only the print link is visible)
        Public Sub SetupExportOptions()

            ' Printer friendly
            Dim oListOpt As cListOption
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
            oListOpt.Body = "<a name=""emf_SiteManagement"" id=""emf_SiteManagement"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_SiteManagement',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fSiteManagementlist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export
            If ew_NotEmpty(SiteManagement.Export) OrElse ew_NotEmpty(SiteManagement.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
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
