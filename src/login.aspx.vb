Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    Public LoginPage As cLogin

    ' Page_Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        LoginPage = New cLogin(Me)

        ' Global page object
        CurrentPage = LoginPage

        ' Page init (after object created)
        LoginPage.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        LoginPage.Page_Main()
    End Sub

    ' Page_Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If LoginPage IsNot Nothing Then
            LoginPage.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Sign-in page object: shows the form and, on a post, checks the user name and password
    ''' through Security.ValidateUser, then returns to the page that sent the visitor here.
    ''' </summary>
    Public Class cLogin
        Inherits AspNetMakerPage
        Implements System.IDisposable

        ' Posted values, written back into the form when it is shown again
        Public Username As String = ""
        Public RememberMe As Boolean = False

        ' Page_Terminate runs once, also when a redirect is followed by Page_Unload
        Private m_Terminated As Boolean = False

        ' Message
        Public ReadOnly Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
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
        Public ReadOnly Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
        End Property

        ' Show message (each message shows once, then it is cleared)
        Public Sub ShowMessage()
            Dim sMessage As String = Message
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            Dim sSuccessMessage As String = SuccessMessage
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            Dim sFailureMessage As String = FailureMessage
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "LoginPage"
            m_PageObjTypeName = "cLogin"

            ' Initialize language object
            If Me.Language Is Nothing Then
                Me.Language = New cLanguage(Me)
            End If

            ' Open connection
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()
        End Sub

        ' Page init
        Public Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ' Page_Terminate: release the connection, then go to url if given
        Public Sub Page_Terminate(ByVal url As String)
            If m_Terminated Then Return
            m_Terminated = True
            If Conn IsNot Nothing Then Conn.Dispose()
            If ew_NotEmpty(url) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ' Page main processing: a GET shows the form; a POST signs in or shows why not
        Public Sub Page_Main()
            If Not ew_SameText(System.Web.HttpContext.Current.Request.HttpMethod, "POST") Then Return
            Username = Trim(ew_Post("username"))
            Dim sPassword As String = ew_Post("password")
            RememberMe = ew_NotEmpty(ew_Post("rememberme"))
            If Username = "" Then
                FailureMessage = Language.Phrase("EnterUid")
            ElseIf sPassword = "" Then
                FailureMessage = Language.Phrase("EnterPwd")
            ElseIf Security.ValidateUser(Username, sPassword, RememberMe) Then
                ' Back to the page that sent the visitor here, else to the first page the user may open
                Dim sUrl As String = Security.LastUrl()
                If ew_Empty(sUrl) Then sUrl = DefaultUrl()
                Page_Terminate(sUrl)
            Else
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
        End Sub

        ' The first list page whose table the user may list, else the Client add page when the
        ' user may add Clients, else the ClientContactType list
        Private Function DefaultUrl() As String
            For Each sTable As String In New String() {"ClientContactType", "UserLanguage", "SiteManagement"}
                Security.LoadCurrentUserLevel(sTable)
                If Security.CanList() Then Return sTable & "list.aspx"
            Next
            Security.LoadCurrentUserLevel("Client")
            If Security.CanAdd() Then Return "Clientadd.aspx"
            Return "ClientContactTypelist.aspx"
        End Function
    End Class
End Class
