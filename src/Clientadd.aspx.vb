' Runs the page that adds one Client record. On each request the outer page builds a cClient_add
' object, which checks login and add permission, then either handles a posted form or prepares a
' blank or copied record, and finally renders the add form. A posted form carries an action code
' in a_add. The code loads the keyed old row if there is one, reads and validates the posted
' values and, when the action is A, inserts the row through AddRow and redirects to the return
' URL. Without a post, a ClientID in the query string puts the page in copy mode. Status messages
' build up in session until ShowMessage writes and clears them, and Page_Terminate releases the
' connection and table objects and performs any redirect.
Imports System.data
Imports System.data.sqlclient
Imports System.Collections.Specialized
Imports System.Web

Partial Public Class Clientadd
    Inherits AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' A new one is created on every Page_Load. Page_Unload disposes it only when it was actually
    ''' created.
    ''' </summary>
    Public Client_add As cClient_add

#Region " ASP.Net Page Loading event "
    ''' <summary>
    ''' The order matters. CurrentPage points at the new object before Page_Init runs. Page_Init
    ''' checks login and permissions, which may redirect, and that must happen before Page_Main
    ''' touches the form or the database.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Client_add = New cClient_add(Me)
        CurrentPage = Client_add
        Client_add.Page_Init()
        ' Buffering lets Page_Terminate clear already written output and still redirect later in
        ' the request.
        Response.Buffer = True

        ew_Header(False)

        Client_add.Page_Main()
    End Sub
#End Region

#Region " ASP.Net Page Unloading event "

    ''' <summary>
    ''' Dispose calls Page_Terminate with an empty URL, so cleanup runs without a redirect unless
    ''' Page_Redirecting supplies one.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Client_add Is Nothing Then
            Client_add.Dispose()
        End If
    End Sub
#End Region

#Region " Page Class "
    ' Page class
    Public Class cClient_add
        Inherits AspNetMakerPage
        Implements IDisposable

#Region " Fields "
        ' Variables
        Private RsWrk As ArrayList
        ''' <summary>
        ''' RenderRow reuses these scratch fields for each lookup query. Each field block overwrites
        ''' them, so they carry no meaning between blocks or calls.
        ''' </summary>
        Private drWrk As Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk() As String
        ''' <summary>
        ''' ShowPageHeader and ShowPageFooter hand these strings to their rendering hooks first. An
        ''' empty result writes nothing.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public Priv As Integer
        ''' <summary>
        ''' LoadOldRecord fills this with a reader over the row whose key is stored on the table
        ''' object. Page_Main converts it with Conn.GetRow and passes it to AddRow, so the insert
        ''' events receive the old values. It is Nothing when no key is stored.
        ''' </summary>
        Public OldRecordset As SqlDataReader = Nothing
        ''' <summary>
        ''' Page_Main sets this. On a GET it is True only when ClientID is in the query string. On a
        ''' post it takes the result of LoadOldRecord.
        ''' </summary>
        Public CopyRecord As Boolean

#End Region

#Region " Message "
        ' Message
        Public Property Message() As String
            Get
                ' Reading does not clear the text. Only ShowMessage empties the session slot.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' Assigning appends instead of replacing. ew_AddMessage merges the new text into
                ' what is already in session, and the combined sMessage is written back, so
                ' several assignments in one request all show up together.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ' Failure Message
        Public Property FailureMessage() As String
            Get
                ' Failure text has its own session slot, so ShowMessage can render it with the
                ' error style, apart from general and success text.
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' This appends in the same way as Message. AddRow, ValidateForm results and the
                ' missing-record case all feed this slot.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        ' Success Message
        Public Property SuccessMessage() As String
            Get
                ' Success text is kept separately and displayed with its own style.
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' The value is appended, not replaced. Page_Main sets it just before redirecting,
                ' so it survives into the next page through session.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' The three kinds are handled in a fixed order: general, success, failure. Each goes
            ' through Message_Showing with its type tag, which may rewrite or blank it. Only
            ' non-empty text is written, and its slot is then emptied so it appears once.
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
            Dim sFailureMessage As String = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub
#End Region

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in ? or &, so callers can append more parameters
                ' directly. With the token enabled it reads like the current page name followed by
                ' ?t= and TableVar and a trailing &.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Client.UseTokenInUrl Then sUrl = sUrl & "t=" & Client.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show page header
        Public Sub ShowPageHeader()
            ' The header is copied so Page_DataRendering can change or blank it by reference
            ' without altering PageHeader itself.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show page footer
        Public Sub ShowPageFooter()
            ' This works like the header. Page_DataRendered may rewrite the footer text before it
            ' is written.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With tokens in use, the request belongs to this page only if its t value equals
            ' TableVar. A query-string t is checked last, so it overrides the posted one. With
            ' neither present the result is False. Without tokens every request is accepted.
            If Client.UseTokenInUrl Then
                Dim bResult As Boolean = False
                If ObjForm IsNot Nothing Then bResult = (Client.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bResult = (Client.TableVar = ew_Get("t"))
                Return bResult
            Else
                Return True
            End If
        End Function

#Region "Page Inherit from Parent page"
        ' Page Inherit from Parent page

        Public ReadOnly Property AspNetPage() As Clientadd
            Get
                ' The parent is cast to Clientadd. CType raises InvalidCastException if the parent
                ' is some other page type.
                Return CType(m_ParentPage, Clientadd)
            End Get
        End Property

        ''' <summary>
        ''' The value is stored on the parent page, so the page object and its parent share one
        ''' cClient instance. The constructor creates it only when the parent has none yet.
        ''' </summary>
        Public Overloads Property Client() As cClient
            Get
                Return Me.ParentPage.Client
            End Get
            Set(ByVal Value As cClient)
                Me.ParentPage.Client = Value
            End Set
        End Property

        ''' <summary>
        ''' Shared through the parent page in the same way as Client. The add form's user dropdown
        ''' uses it to add its user filter.
        ''' </summary>
        Public Overloads Property Users() As cUsers
            Get
                Return Me.ParentPage.Users
            End Get
            Set(ByVal Value As cUsers)
                Me.ParentPage.Users = Value
            End Set
        End Property

#End Region

#Region " Page class constructor "
        ' Page class constructor
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' This is set before the Client and Users properties are read further down, because
            ' both go through ParentPage.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "Client_add"
            m_PageObjTypeName = "cClient_add"

            ' Initialize Language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Initialize Client object
            If Client Is Nothing Then Client = New cClient(Me)

            ' Initialize Users object
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name
            m_TableName = "Client"

            ' Table object
            m_Table = Client

            ' Initialize current table object
            CurrentTable = Client

            ' Initialize connection object
            If Conn Is Nothing Then Conn = New cConnection
        End Sub
#End Region

#Region " Page_Init "
        ' Page_Init
        Public Sub Page_Init()

            ' Page Security
            Security = New cAdvancedSecurity(Me)

            ' Check if login user
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' This check runs after AutoLogin has had its chance. If the user is still not logged
            ' in, the current URL is saved for later and the page ends with a redirect to the
            ' login page.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Load Table permissions
            Security.TablePermission_Loading()
            ' The user level is loaded for TableName, which the constructor set to Client. The
            ' loading and loaded hooks bracket the call.
            Security.LoadCurrentUserLevel(Me.TableName) ' Load user level of table
            Security.TablePermission_Loaded()
            ' The login state is checked again because loading permissions happens between the two
            ' checks.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Check permission
            If Not Security.CanAdd Then
                ' A logged-in user without add rights is sent back to the list page instead of the
                ' login page.
                Security.SaveLastUrl()
                Page_Terminate("Clientlist.aspx")
            End If

            ' Load user ID
            Security.UserID_Loading()
            ' A user ID is loaded only for a logged-in user, but the loading and loaded hooks run
            ' either way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()
            ' The form object must exist before Page_Main reads a_add. The parent's loading hook
            ' runs after it is created.
            ParentPage.Page_Loading()

            Page_Load()
        End Sub
#End Region

#Region " Page_Terminate "
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ''' <summary>
        ''' Cleanup happens in a fixed order. The unload hooks run first, then Page_Redirecting may
        ''' change the target, then the connection and table objects are disposed, and a redirect
        ''' happens only if the final URL is non-empty.
        ''' </summary>
        Public Overloads Sub Page_Terminate(ByVal url As String)
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()

            ' Clean up page object
            Client.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clearing drops buffered output. Response.Redirect with a single argument also
                ' ends the request, so statements after a Page_Terminate call that has a URL do
                ' not run.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub
#End Region

        ' -----------------
        ' Page Main
        ' -----------------
        Public Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                Client.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                ' The key comes from what SetKey stored earlier, not from the form. The stored
                ' row's values are loaded first, so the posted values read next are applied over
                ' them.
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    Client.CurrentAction = "I" ' Form error, reset action
                    Client.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                    FailureMessage = gsFormError
                End If
            Else

                ' Load key values from QueryString
                CopyRecord = True
                ' For example, a request with ClientID=5 stores key 5, sets CopyRecord and action
                ' C, and LoadRow then fills the form from row 5. Without ClientID the key is
                ' cleared, so a later post finds no old record.
                If ew_Get("ClientID") <> "" Then
                    Client.ClientID.QueryStringValue = ew_Get("ClientID")
                    Client.SetKey("ClientID", Client.ClientID.CurrentValue) ' Set up key
                Else
                    Client.SetKey("ClientID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then
                    Client.CurrentAction = "C" ' Copy record
                Else
                    Client.CurrentAction = "I" ' Display blank record
                    ' This runs only for a blank form. A copy takes its values from LoadRow
                    ' instead.
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Perform action based on action code
            Select Case Client.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy an existing record
                    ' No row found means a NoRecord failure message and a redirect to the list.
                    ' The message survives the redirect because it is kept in session.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("Clientlist.aspx") ' No matching record, return to list
                    End If
                Case "A" ' Add new record
                    ' The flag is set before the insert is attempted. Whether mail goes out is
                    ' left to the table object.
                    Client.SendEmail = True ' Send email on add success
                    ' AddRow receives the old row as a dictionary, taken from OldRecordset, so the
                    ' insert events can compare old and new values.
                    If AddRow(Me.Conn.GetRow(OldRecordset)) Then ' Add success
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Dim sReturnUrl As String = Client.ReturnUrl
                        If ew_GetPageName(sReturnUrl) = "Clientview.aspx" Then
                            sReturnUrl = Client.ViewUrl ' View paging, return to View page with keyurl directly
                        End If
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        ' AddRow has already set the failure text. Restoring the form values makes
                        ' the form come back with what the user typed.
                        Client.EventCancelled = True ' Set event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            Client.RowType = 2 ' Render add type

            ' Render row
            Client.ResetAttrs()
            ' RowType was just set to 2, so RenderRow takes its add branch and builds the dropdown
            ' lists for the form.
            RenderRow()
        End Sub

        ' Get upload files
        Public Sub GetUploadFiles()
            ' Get upload data
            Dim OriginalIndex As Integer = ObjForm.Index ' Save old index
            ' The index is moved to 0 to read a_confirm and then put back, so the caller's
            ' position in the form stays as it was.
            ObjForm.Index = 0
            Dim confirmPage As Boolean = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = OriginalIndex ' Restore old index
        End Sub

        ' Load default values
        Public Sub LoadDefaultValues()
            ' Each field starts as DBNull with OldValue equal to CurrentValue, so nothing appears
            ' changed. ClientID is not touched.
            Client.CompanyID.CurrentValue = System.DBNull.Value
            Client.CompanyID.OldValue = Client.CompanyID.CurrentValue
            Client.RegisteredFromApplicationID.CurrentValue = System.DBNull.Value
            Client.RegisteredFromApplicationID.OldValue = Client.RegisteredFromApplicationID.CurrentValue
            Client.ClientName.CurrentValue = System.DBNull.Value
            Client.ClientName.OldValue = Client.ClientName.CurrentValue
            Client.ClientCityID.CurrentValue = System.DBNull.Value
            Client.ClientCityID.OldValue = Client.ClientCityID.CurrentValue
            Client.ClientMail.CurrentValue = System.DBNull.Value
            Client.ClientMail.OldValue = Client.ClientMail.CurrentValue
            Client.RegisterDate.CurrentValue = System.DBNull.Value
            Client.RegisterDate.OldValue = Client.RegisterDate.CurrentValue
            Client.UserID.CurrentValue = System.DBNull.Value
            Client.UserID.OldValue = Client.UserID.CurrentValue
            Client.UserID_Add.CurrentValue = System.DBNull.Value
            Client.UserID_Add.OldValue = Client.UserID_Add.CurrentValue
            Client.Date_Add.CurrentValue = System.DBNull.Value
            Client.Date_Add.OldValue = Client.Date_Add.CurrentValue
        End Sub

        ' Load form values
        Public Sub LoadFormValues()

            ' Get the form values

            If Not Client.CompanyID.FldIsDetailKey Then
                ' A field marked as a detail key keeps its current value. Only the other fields
                ' take the posted x_ value.
                Client.CompanyID.FormValue = ObjForm.GetValue("x_CompanyID")
            End If
            If Not Client.RegisteredFromApplicationID.FldIsDetailKey Then
                Client.RegisteredFromApplicationID.FormValue = ObjForm.GetValue("x_RegisteredFromApplicationID")
            End If
            If Not Client.ClientName.FldIsDetailKey Then
                Client.ClientName.FormValue = ObjForm.GetValue("x_ClientName")
            End If
            If Not Client.ClientCityID.FldIsDetailKey Then
                Client.ClientCityID.FormValue = ObjForm.GetValue("x_ClientCityID")
            End If
            If Not Client.ClientMail.FldIsDetailKey Then
                Client.ClientMail.FormValue = ObjForm.GetValue("x_ClientMail")
            End If
            If Not Client.RegisterDate.FldIsDetailKey Then
                Client.RegisterDate.FormValue = ObjForm.GetValue("x_RegisterDate")
                ' The date is unformatted only when the form actually posted it. The code 7 used
                ' here must match the 7 that RenderRow passes to ew_FormatDateTime for
                ' RegisterDate, so the two must be changed together.
                If ObjForm.HasValue("x_RegisterDate") Then
                    Client.RegisterDate.CurrentValue = ew_UnformatDateTime(Client.RegisterDate.CurrentValue, 7)
                End If
            End If
            If Not Client.UserID.FldIsDetailKey Then
                Client.UserID.FormValue = ObjForm.GetValue("x_UserID")
            End If
            If Not Client.UserID_Add.FldIsDetailKey Then
                Client.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Client.Date_Add.FldIsDetailKey Then
                Client.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' This works like RegisterDate but with code 11, which is paired with the
                ' formatting of Date_Add in RenderRow.
                If ObjForm.HasValue("x_Date_Add") Then
                    Client.Date_Add.CurrentValue = ew_UnformatDateTime(Client.Date_Add.CurrentValue, 11)
                End If
            End If

        End Sub

        ' Restore form values
        Public Sub RestoreFormValues()
            ' The stored old row is reloaded first, then every posted value overwrites the current
            ' value. Unlike LoadFormValues, both dates are unformatted here whether or not they
            ' were posted.
            LoadOldRecord()
            Client.CompanyID.CurrentValue = Client.CompanyID.FormValue
            Client.RegisteredFromApplicationID.CurrentValue = Client.RegisteredFromApplicationID.FormValue
            Client.ClientName.CurrentValue = Client.ClientName.FormValue
            Client.ClientCityID.CurrentValue = Client.ClientCityID.FormValue
            Client.ClientMail.CurrentValue = Client.ClientMail.FormValue
            Client.RegisterDate.CurrentValue = Client.RegisterDate.FormValue
            Client.RegisterDate.CurrentValue = ew_UnformatDateTime(Client.RegisterDate.CurrentValue, 7)
            Client.UserID.CurrentValue = Client.UserID.FormValue
            Client.UserID_Add.CurrentValue = Client.UserID_Add.FormValue
            Client.Date_Add.CurrentValue = Client.Date_Add.FormValue
            Client.Date_Add.CurrentValue = ew_UnformatDateTime(Client.Date_Add.CurrentValue, 11)
            Client.ClientID.CurrentValue = Client.ClientID.FormValue
        End Sub

        ' Load row based on key values
        Public Function LoadRow() As Boolean
            ' The key filter may be rewritten by Row_Selecting before it becomes CurrentFilter and
            ' is turned into Client.SQL. Any exception returns False, just as a missing row does,
            ' and Finally closes the temporary reader on every path, including the early returns.
            Dim dr As SqlDataReader = Nothing
            Dim sFilter As String = Client.KeyFilter
            ' Call Row Selecting event
            Client.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Client.CurrentFilter = sFilter

            Dim sSql As String = Client.SQL
            Try

                dr = Me.Conn.GetTempDataReader(sSql)

                ' Only the first matching row is used.
                If Not dr.Read() Then
                    Return False
                End If

                ' Load row values
                LoadRowValues(dr)
                Return True
            Catch
                Return False
            Finally
                Me.Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader is a no-op. Row_Selected sees the row dictionary before any field
            ' is filled. UserID_Edit and Date_Edit are loaded too, though the add form never posts
            ' them.
            If dr Is Nothing Then Return
            ' Get the field contents
            Dim row As OrderedDictionary = Me.Conn.GetRow(dr)
            Client.Row_Selected(row)
            Client.ClientID.DbValue = row("ClientID")
            Client.CompanyID.DbValue = row("CompanyID")
            Client.RegisteredFromApplicationID.DbValue = row("RegisteredFromApplicationID")
            Client.ClientName.DbValue = row("ClientName")
            Client.ClientCityID.DbValue = row("ClientCityID")
            Client.ClientMail.DbValue = row("ClientMail")
            Client.RegisterDate.DbValue = row("RegisterDate")
            Client.UserID.DbValue = row("UserID")
            Client.UserID_Add.DbValue = row("UserID_Add")
            Client.Date_Add.DbValue = row("Date_Add")
            Client.UserID_Edit.DbValue = row("UserID_Edit")
            Client.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Load old recordset
        Public Function LoadOldRecord() As Boolean
            ' This returns False only when no key is stored. A stored key whose row no longer
            ' exists still returns True, with OldRecordset left as the reader that found nothing.
            Dim bValidKey As Boolean = True
            ' Load key values from Session.
            If ew_NotEmpty(Client.GetKey("ClientID")) Then
                Client.ClientID.CurrentValue = Client.GetKey("ClientID") ' ClientID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                ' Load row based on key values
                Client.CurrentFilter = Client.KeyFilter

                Dim sql As String = Client.SQL

                OldRecordset = Me.Conn.GetTempDataReader(sql)
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read Then
                    ' Get the field contents
                    LoadRowValues(OldRecordset)
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        ' Render row values based on field settings
        Public Sub RenderRow()
            ' Call Row Rendering event
            Client.Row_Rendering()

            ' This branch is for the view type of row. Each lookup field queries its related table
            ' for display text. When no row matches, the raw value is shown, and an empty value
            ' becomes DBNull.
            If Client.RowType = 1 Then ' View row

                ' CompanyID
                If ew_NotEmpty(Client.CompanyID.CurrentValue) Then
                    ' For example, CompanyID 3 produces SELECT [Name_Unused] FROM [dbo].[Company]
                    ' WHERE ([CompanyID] = 3) ORDER BY [Name_Unused] Asc. The value is passed
                    ' through ew_AdjustSql and appended without quotes.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(Client.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    ' sWhereWrk was just emptied, so the WHERE clause is only the filter in
                    ' parentheses.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    ' Only the first row counts. With the ORDER BY, that is the alphabetically
                    ' first name for the key.
                    If drWrk.Read Then
                        Client.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        Client.CompanyID.ViewValue = Client.CompanyID.CurrentValue
                    End If

                    ' The reader is closed after either Read outcome, before the next lookup opens
                    ' one.
                    Me.Conn.CloseTempDataReader()
                Else
                    Client.CompanyID.ViewValue = System.DBNull.Value
                End If
                Client.CompanyID.ViewCustomAttributes = ""

                ' RegisteredFromApplicationID
                If ew_NotEmpty(Client.RegisteredFromApplicationID.CurrentValue) Then
                    ' This follows the same pattern as CompanyID but without ORDER BY, so if
                    ' several rows match, the database decides which name is read first.
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(Client.RegisteredFromApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Client.RegisteredFromApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        Client.RegisteredFromApplicationID.ViewValue = Client.RegisteredFromApplicationID.CurrentValue
                    End If

                    Me.Conn.CloseTempDataReader()
                Else
                    Client.RegisteredFromApplicationID.ViewValue = System.DBNull.Value
                End If
                Client.RegisteredFromApplicationID.ViewCustomAttributes = ""

                ' ClientName
                Client.ClientName.ViewValue = Client.ClientName.CurrentValue
                Client.ClientName.ViewCustomAttributes = ""

                ' ClientCityID
                If ew_NotEmpty(Client.ClientCityID.CurrentValue) Then
                    ' The city lookup maps ClientCityID to CityID in the City table and shows its
                    ' name column.
                    sFilterWrk = "[CityID] = " & ew_AdjustSql(Client.ClientCityID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[City]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Client.ClientCityID.ViewValue = drWrk("Name_Unused")
                    Else
                        Client.ClientCityID.ViewValue = Client.ClientCityID.CurrentValue
                    End If

                    Me.Conn.CloseTempDataReader()
                Else
                    Client.ClientCityID.ViewValue = System.DBNull.Value
                End If
                Client.ClientCityID.ViewCustomAttributes = ""

                ' ClientMail
                Client.ClientMail.ViewValue = Client.ClientMail.CurrentValue
                Client.ClientMail.ViewCustomAttributes = ""

                ' RegisterDate
                Client.RegisterDate.ViewValue = Client.RegisterDate.CurrentValue
                ' Display format 7 here pairs with ew_UnformatDateTime code 7 in LoadFormValues
                ' and RestoreFormValues.
                Client.RegisterDate.ViewValue = ew_FormatDateTime(Client.RegisterDate.ViewValue, 7)
                Client.RegisterDate.ViewCustomAttributes = ""

                ' UserID
                If ew_NotEmpty(Client.UserID.CurrentValue) Then
                    ' UserID, UserID_Add and UserID_Edit all resolve through the Users table to
                    ' FullName, each with its own query.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Client.UserID.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Client.UserID.ViewValue = drWrk("FullName")
                    Else
                        Client.UserID.ViewValue = Client.UserID.CurrentValue
                    End If

                    Me.Conn.CloseTempDataReader()
                Else
                    Client.UserID.ViewValue = System.DBNull.Value
                End If
                Client.UserID.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Client.UserID_Add.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Client.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Client.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Client.UserID_Add.ViewValue = Client.UserID_Add.CurrentValue
                    End If

                    Me.Conn.CloseTempDataReader()
                Else
                    Client.UserID_Add.ViewValue = System.DBNull.Value
                End If
                Client.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Client.Date_Add.ViewValue = Client.Date_Add.CurrentValue
                ' Format 11 pairs with the unformat code used for Date_Add when reading the form.
                Client.Date_Add.ViewValue = ew_FormatDateTime(Client.Date_Add.ViewValue, 11)
                Client.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Client.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Client.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Client.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Client.UserID_Edit.ViewValue = Client.UserID_Edit.CurrentValue
                    End If

                    Me.Conn.CloseTempDataReader()
                Else
                    Client.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                Client.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Client.Date_Edit.ViewValue = Client.Date_Edit.CurrentValue
                Client.Date_Edit.ViewValue = ew_FormatDateTime(Client.Date_Edit.ViewValue, 11)
                Client.Date_Edit.ViewCustomAttributes = ""

                ' CompanyID
                Client.CompanyID.LinkCustomAttributes = ""
                Client.CompanyID.HrefValue = ""
                Client.CompanyID.TooltipValue = ""

                ' RegisteredFromApplicationID
                Client.RegisteredFromApplicationID.LinkCustomAttributes = ""
                Client.RegisteredFromApplicationID.HrefValue = ""
                Client.RegisteredFromApplicationID.TooltipValue = ""

                ' ClientName
                Client.ClientName.LinkCustomAttributes = ""
                Client.ClientName.HrefValue = ""
                Client.ClientName.TooltipValue = ""

                ' ClientCityID
                Client.ClientCityID.LinkCustomAttributes = ""
                Client.ClientCityID.HrefValue = ""
                Client.ClientCityID.TooltipValue = ""

                ' ClientMail
                Client.ClientMail.LinkCustomAttributes = ""
                ' A non-null mail value becomes a mailto: link that opens in a new window. The
                ' address comes from ViewValue when it is non-empty, otherwise from CurrentValue.
                ' When exporting, the link is converted to a full URL.
                If Not IsDBNull(Client.ClientMail.CurrentValue) Then
                    Client.ClientMail.HrefValue = "mailto:" & IIf(ew_NotEmpty(Client.ClientMail.ViewValue), Convert.ToString(Client.ClientMail.ViewValue), Convert.ToString(Client.ClientMail.CurrentValue))
                    Client.ClientMail.LinkAttrs("target") = "_blank"
                    If Client.Export <> "" Then Client.ClientMail.HrefValue = ew_ConvertFullUrl(Client.ClientMail.HrefValue)
                Else
                    Client.ClientMail.HrefValue = ""
                End If
                Client.ClientMail.TooltipValue = ""

                ' RegisterDate
                Client.RegisterDate.LinkCustomAttributes = ""
                Client.RegisterDate.HrefValue = ""
                Client.RegisterDate.TooltipValue = ""

                ' UserID
                Client.UserID.LinkCustomAttributes = ""
                Client.UserID.HrefValue = ""
                Client.UserID.TooltipValue = ""

                ' UserID_Add
                Client.UserID_Add.LinkCustomAttributes = ""
                Client.UserID_Add.HrefValue = ""
                Client.UserID_Add.TooltipValue = ""

                ' Date_Add
                Client.Date_Add.LinkCustomAttributes = ""
                Client.Date_Add.HrefValue = ""
                Client.Date_Add.TooltipValue = ""
            ElseIf Client.RowType = 2 Then ' Add row

                ' RegisteredFromApplicationID
                Client.RegisteredFromApplicationID.EditCustomAttributes = ""
                ' The add form offers dropdowns only for application, city and user, plus text
                ' inputs for name and mail. CompanyID, RegisterDate, UserID_Add and Date_Add get
                ' no edit values because AddRow sets them itself.
                sFilterWrk = ""
                ' The blank columns give every lookup row the same shape: an ID, then DispFld,
                ' then empty extra display and filter columns.
                sSqlWrk = "SELECT [ApplicationID], [ApplicationName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Application]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                alwrk = Me.Conn.GetRows(sSqlWrk)
                ' A placeholder is put first in the list. Its keys "0" and "1" hold an empty value
                ' and the PleaseSelect label, so the dropdown opens with no real choice selected.
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Client.RegisteredFromApplicationID.EditValue = alwrk

                ' ClientName
                Client.ClientName.EditCustomAttributes = ""
                ' Text inputs get HTML-encoded current values, so posted text shows safely when
                ' the form is displayed again.
                Client.ClientName.EditValue = ew_HtmlEncode(Client.ClientName.CurrentValue)

                ' ClientCityID
                Client.ClientCityID.EditCustomAttributes = ""
                sFilterWrk = ""
                sSqlWrk = "SELECT [CityID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[City]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                alwrk = Me.Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Client.ClientCityID.EditValue = alwrk

                ' ClientMail
                Client.ClientMail.EditCustomAttributes = ""
                Client.ClientMail.EditValue = ew_HtmlEncode(Client.ClientMail.CurrentValue)

                ' UserID
                Client.UserID.EditCustomAttributes = ""
                sFilterWrk = ""
                sSqlWrk = "SELECT [UserID], [FullName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Users]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                ' Only the user list passes through AddUserIDFilter, which may add a condition to
                ' the WHERE, so the choices can depend on the current user.
                sWhereWrk = Users.AddUserIDFilter(sWhereWrk) ' Call Added User ID Filter event
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                alwrk = Me.Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Client.UserID.EditValue = alwrk

                ' CompanyID
                Client.CompanyID.HrefValue = ""

                ' RegisteredFromApplicationID
                Client.RegisteredFromApplicationID.HrefValue = ""

                ' ClientName
                Client.ClientName.HrefValue = ""

                ' ClientCityID
                Client.ClientCityID.HrefValue = ""

                ' ClientMail
                If Not IsDBNull(Client.ClientMail.CurrentValue) Then
                    ' This uses the same mailto rule as the view branch, but reads EditValue,
                    ' which is the HTML-encoded mail text set above.
                    Client.ClientMail.HrefValue = "mailto:" & IIf(ew_NotEmpty(Client.ClientMail.EditValue), Convert.ToString(Client.ClientMail.EditValue), Convert.ToString(Client.ClientMail.CurrentValue))
                    Client.ClientMail.LinkAttrs("target") = "_blank"
                    If Client.Export <> "" Then Client.ClientMail.HrefValue = ew_ConvertFullUrl(Client.ClientMail.HrefValue)
                Else
                    Client.ClientMail.HrefValue = ""
                End If

                ' RegisterDate
                Client.RegisterDate.HrefValue = ""

                ' UserID
                Client.UserID.HrefValue = ""

                ' UserID_Add
                Client.UserID_Add.HrefValue = ""

                ' Date_Add
                Client.Date_Add.HrefValue = ""
            End If
            ' Field titles are prepared only for row types 2, 3 and 4.
            If Client.RowType = 2 OrElse Client.RowType = 3 OrElse Client.RowType = 4 Then ' Add/Edit/Search row
                Client.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Client.RowType <> 6 Then
                Client.Row_Rendered()
            End If
        End Sub

        ' Validate form
        Public Function ValidateForm() As Boolean
            ' Initialize form error message
            gsFormError = ""

            ' Check required fields
            If ew_Empty(Client.RegisteredFromApplicationID.FormValue) Then
                ' Every required check runs and appends its own message, so one failed post can
                ' list several missing fields. The required fields are application, name, city,
                ' mail and user.
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Client.RegisteredFromApplicationID.FldCaption)
            End If
            If ew_Empty(Client.ClientName.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Client.ClientName.FldCaption)
            End If
            If ew_Empty(Client.ClientCityID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Client.ClientCityID.FldCaption)
            End If
            If ew_Empty(Client.ClientMail.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Client.ClientMail.FldCaption)
            End If
            ' The email format check runs independently of the required check above.
            If Not ew_CheckEmail(Client.ClientMail.FormValue) Then
                ew_AddMessage(gsFormError, Client.ClientMail.FldErrMsg)
            End If
            If ew_Empty(Client.UserID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Client.UserID.FldCaption)
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form Custom Validate event
            Dim sFormCustomError As String = ""
            ' AndAlso short-circuits. When the built-in checks fail, Form_CustomValidate is not
            ' called and sFormCustomError stays empty. The result is True only when gsFormError is
            ' empty and the custom check returns True.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ' Set up error message
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        ' Add record
        Public Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            Dim bInsertRow As Boolean = False
            ' Add new record
            Dim RsNew As New OrderedDictionary()
            Try
                ' Four columns ignore posted input. CompanyID comes from CurrentParentUserID,
                ' UserID_Add from CurrentUserID, and RegisterDate and Date_Add from the current
                ' time. The rest go through SetDbValue with DBNull as the fallback.
                Client.CompanyID.DbValue = CurrentParentUserID()
                RsNew("CompanyID") = Client.CompanyID.DbValue
                Client.RegisteredFromApplicationID.SetDbValue(RsNew, Client.RegisteredFromApplicationID.CurrentValue, System.DBNull.Value, False)
                Client.ClientName.SetDbValue(RsNew, Client.ClientName.CurrentValue, System.DBNull.Value, False)
                Client.ClientCityID.SetDbValue(RsNew, Client.ClientCityID.CurrentValue, System.DBNull.Value, False)
                Client.ClientMail.SetDbValue(RsNew, Client.ClientMail.CurrentValue, System.DBNull.Value, False)
                Client.RegisterDate.DbValue = ew_CurrentDateTime()
                RsNew("RegisterDate") = Client.RegisterDate.DbValue
                Client.UserID.SetDbValue(RsNew, Client.UserID.CurrentValue, System.DBNull.Value, False)
                Client.UserID_Add.DbValue = CurrentUserID()
                RsNew("UserID_Add") = Client.UserID_Add.DbValue
                Client.Date_Add.DbValue = ew_CurrentDateTime()
                RsNew("Date_Add") = Client.Date_Add.DbValue
            Catch ex As Exception
                ' An error while building the new row stops here with its message as the failure
                ' text, and no insert is attempted.
                FailureMessage = ex.Message
                Return False
            End Try

            ' Call Row Inserting event
            If Client.Row_Inserting(RsOld, RsNew) Then
                Try
                    ' A database error from Insert is reported through FailureMessage, and the
                    ' result becomes False.
                    Client.Insert(RsNew)
                    bInsertRow = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    bInsertRow = False
                End Try
            Else
                If Client.CancelMessage <> "" Then
                    FailureMessage = Client.CancelMessage
                    Client.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                bInsertRow = False
            End If
            If bInsertRow Then
                ' The generated key is read only after a successful insert and stored in RsNew, so
                ' Row_Inserted sees the new ClientID.
                Client.ClientID.DbValue = Me.Conn.GetLastInsertId()
                RsNew("ClientID") = Client.ClientID.DbValue
            End If
            If bInsertRow Then

                ' Call Row Inserted event
                Client.Row_Inserted(RsOld, RsNew)
            End If
            ' True only when the insert ran without error. Page_Main then sets the success message
            ' and redirects.
            Return bInsertRow
        End Function

#Region " Page_* Functions (Page Event Functions)"
        ' Page_Load
        Public Sub Page_Load()
        End Sub

        ' Page_Unload
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' Type = ''|'success'|'failure'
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
            Form_CustomValidate = True
        End Function

#End Region

    End Class
#End Region

End Class
