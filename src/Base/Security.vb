' Sign-in state and user level permissions (see [dbo].[Users] and [dbo].[UserLevelPermissions]).
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Holds the signed-in state in session and the current user's rights on one table.
    ''' LoadCurrentUserLevel must run before the Can* checks, since m_Permission starts at 0 and
    ''' each check only tests one of its bits.
    ''' </summary>
    Public Class cAdvancedSecurity
        ' Permission bits
        Public Const AllowAdd As Integer = 1
        Public Const AllowDelete As Integer = 2
        Public Const AllowEdit As Integer = 4
        Public Const AllowList As Integer = 8
        Public Const AllowView As Integer = 32
        Public Const AutoLoginCookie As String = "Travel_System_Centralized_AutoLogin"

        Private m_Page As AspNetMakerPage
        Private m_Permission As Integer ' Rights of the current user on the current table
        Public CurrentUserID As Object

        Public Sub New(ByVal APage As AspNetMakerPage)
            m_Page = APage
        End Sub

        Public Function IsLoggedIn() As Boolean
            ' Signed in only when the session status is the string "login", which LoginUser
            ' writes; a missing status counts as signed out.
            Return ew_SameStr(ew_Session(EW_SESSION_STATUS), "login")
        End Function

        Public Function IsAdmin() As Boolean
            ' Level -1 alone is not enough: the status must also say signed in, so a level left in
            ' session without status "login" gives no admin rights.
            Return IsLoggedIn() AndAlso AspNetMaker9_Travel_System_Centralized.CurrentUserLevel() = -1
        End Function

        ' Check a user name and password against [dbo].[Users]; on success sign the user in
        Public Function ValidateUser(ByVal usr As String, ByVal pwd As String, ByVal autologin As Boolean) As Boolean
            ' An empty user name or password fails before any query and leaves any existing cookie
            ' as it is.
            If ew_Empty(usr) OrElse ew_Empty(pwd) Then Return False
            Dim Params As New OrderedDictionary()
            Params("@usr") = usr
            Params("@pwd") = pwd
            ' Both values go in as parameters; LoginUser uses the first matching row to fill the
            ' session.
            If Not LoginUser("[Username] = @usr AND [Password] = @pwd", Params) Then Return False
            Dim Cookies As HttpCookieCollection = HttpContext.Current.Response.Cookies
            If autologin Then
                ' The cookie value is "user|token": for user "ann" it is "ann|" followed by the
                ' Base64 SHA-256 of "ann", a null char and the password. It expires in a year.
                Cookies(AutoLoginCookie).Value = usr & "|" & LoginToken(usr, pwd)
                Cookies(AutoLoginCookie).Expires = DateTime.Now.AddDays(365)
            Else
                ' Without "remember me", an empty cookie that has already expired replaces any
                ' earlier one, so the browser drops it.
                Cookies(AutoLoginCookie).Value = ""
                Cookies(AutoLoginCookie).Expires = DateTime.Now.AddDays(-1)
            End If
            Return True
        End Function

        ' Sign in again from the cookie that "remember me" wrote
        Public Function AutoLogin() As Boolean
            Dim Cookie As HttpCookie = HttpContext.Current.Request.Cookies(AutoLoginCookie)
            ' A cookie without "|" can't be split into user and token, so it fails at once.
            If Cookie Is Nothing OrElse Not Convert.ToString(Cookie.Value).Contains("|") Then Return False
            ' Splitting at the last "|" keeps any "|" inside the user name in sUser; a Base64
            ' token never contains "|".
            Dim sUser As String = Cookie.Value.Substring(0, Cookie.Value.LastIndexOf("|"))
            Dim sToken As String = Cookie.Value.Substring(Cookie.Value.LastIndexOf("|") + 1)
            Dim Params As New OrderedDictionary()
            Params("@usr") = sUser
            ' The token is rebuilt from the stored password, so after a password change old
            ' cookies no longer match.
            Dim sPwd As Object = m_Page.Conn.ExecuteScalar("SELECT [Password] FROM [dbo].[Users] WHERE [Username] = @usr", Params)
            If ew_Empty(sPwd) OrElse LoginToken(sUser, sPwd) <> sToken Then Return False
            ' Params still holds @usr, so this sign-in looks the user up by user name alone.
            Return LoginUser("[Username] = @usr", Params)
        End Function

        ' The cookie holds a hash of the user name and password, never the password itself
        Private Shared Function LoginToken(ByVal usr As String, ByVal pwd As String) As String
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                ' The null char between the parts keeps pairs such as "ab"+"c" and "a"+"bc" from
                ' hashing alike.
                Return Convert.ToBase64String(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(usr & vbNullChar & pwd)))
            End Using
        End Function

        Private Function LoginUser(ByVal sWhere As String, ByVal Params As OrderedDictionary) As Boolean
            Dim bFound As Boolean = False
            Using dr As SqlDataReader = m_Page.Conn.GetTempDataReader("SELECT [UserID], [CompanyID], [UserLevel] FROM [dbo].[Users] WHERE " & sWhere, Params)
                ' Only the first row read counts. With no row, the session is left unchanged and
                ' False is returned.
                If dr.Read() Then
                    ew_Session(EW_SESSION_STATUS) = "login"
                    ew_Session(EW_SESSION_USER_ID) = dr("UserID")
                    ew_Session(EW_SESSION_PARENT_USER_ID) = dr("CompanyID")
                    ' The level is stored as an integer, which CurrentUserLevel reads back.
                    ew_Session(EW_SESSION_USER_LEVEL) = ew_ConvertToInt(dr("UserLevel"))
                    bFound = True
                End If
            End Using
            m_Page.Conn.CloseTempDataReader()
            Return bFound
        End Function

        ' Remember the page asked for, to return to it after signing in
        Public Sub SaveLastUrl()
            ew_Session(EW_SESSION_LAST_URL) = ew_CurrentUrl()
        End Sub

        Public Function LastUrl() As String
            Return Convert.ToString(ew_Session(EW_SESSION_LAST_URL))
        End Function

        ' Load the current user's rights on a table; the administrator has all rights
        Public Sub LoadCurrentUserLevel(ByVal Table As String)
            ' Reset first, so a signed-out user ends with no rights.
            m_Permission = 0
            If Not IsLoggedIn() Then Exit Sub
            If IsAdmin() Then
                ' The five bits sum to 1+2+4+8+32 = 47; a stored Permission of 47 grants a
                ' non-administrator level the same rights.
                m_Permission = AllowAdd Or AllowDelete Or AllowEdit Or AllowList Or AllowView
                Exit Sub
            End If
            Dim Params As New OrderedDictionary()
            Params("@level") = AspNetMaker9_Travel_System_Centralized.CurrentUserLevel()
            Params("@table") = Table
            ' The stored Permission is a sum of the bits above: 40 (8 + 32) allows list and view
            ' only.
            m_Permission = ew_ConvertToInt(m_Page.Conn.ExecuteScalar("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @level AND [TableName] = @table", Params))
        End Sub

        Public Function CanAdd() As Boolean
            ' Each Can* tests one bit: with m_Permission 13 (1+4+8), CanAdd, CanEdit and CanList
            ' hold, and CanDelete and CanView don't.
            Return (m_Permission And AllowAdd) <> 0
        End Function

        Public Function CanDelete() As Boolean
            Return (m_Permission And AllowDelete) <> 0
        End Function

        Public Function CanEdit() As Boolean
            Return (m_Permission And AllowEdit) <> 0
        End Function

        Public Function CanList() As Boolean
            Return (m_Permission And AllowList) <> 0
        End Function

        Public Function CanView() As Boolean
            Return (m_Permission And AllowView) <> 0
        End Function

        ' Load the signed-in user's ID
        Public Sub LoadUserID()
            ' Copies the session value as it is at the time of the call; a later sign-in isn't
            ' reflected until this runs again.
            CurrentUserID = AspNetMaker9_Travel_System_Centralized.CurrentUserID()
        End Sub

#Region "Events"
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
#End Region
    End Class
End Class
