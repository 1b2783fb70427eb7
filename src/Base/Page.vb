' The base page class that every code-behind inherits, and the page object base class that each
' page's nested page class inherits. The other parts of this class are in the files beside this one.
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Table objects
    Public ClientContactType As cClientContactType
    Public UserLanguage As cUserLanguage
    Public Client As cClient
    Public SiteManagement As cSiteManagement
    Public Users As cUsers

    ' Objects shared by the page and its page object
    Public Language As cLanguage
    Public Security As cAdvancedSecurity
    Public Conn As cConnection
    Public ObjForm As cFormObj

    ' Work fields for rendering lookups
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public selwrk As String
    Public emptywrk As Boolean

    ' Per-request state, kept in the request's items so that concurrent requests don't share it
    Private Shared Property RequestItem(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Items("ew_" & name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Items("ew_" & name) = value
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return RequestItem("CurrentPage")
        End Get
        Set(ByVal value As AspNetMakerPage)
            RequestItem("CurrentPage") = value
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return RequestItem("CurrentTable")
        End Get
        Set(ByVal value As cTable)
            RequestItem("CurrentTable") = value
        End Set
    End Property

    ' Export type, used in header
    Public Shared Property gsExport() As String
        Get
            Return Convert.ToString(RequestItem("Export"))
        End Get
        Set(ByVal value As String)
            RequestItem("Export") = value
        End Set
    End Property

    ' Export file name, used in header
    Public Shared Property gsExportFile() As String
        Get
            Return Convert.ToString(RequestItem("ExportFile"))
        End Get
        Set(ByVal value As String)
            RequestItem("ExportFile") = value
        End Set
    End Property

    ' Form error message of the current request
    Public Shared Property gsFormError() As String
        Get
            Return Convert.ToString(RequestItem("FormError"))
        End Get
        Set(ByVal value As String)
            RequestItem("FormError") = value
        End Set
    End Property

    ' Session keys of the signed-in user
    Public Const EW_SESSION_STATUS As String = "Travel_System_Centralized_Status"
    Public Const EW_SESSION_USER_ID As String = "Travel_System_Centralized_UserID"
    Public Const EW_SESSION_PARENT_USER_ID As String = "Travel_System_Centralized_ParentUserID"
    Public Const EW_SESSION_USER_LEVEL As String = "Travel_System_Centralized_UserLevel"
    Public Const EW_SESSION_LAST_URL As String = "Travel_System_Centralized_LastUrl"

    ' Current user ID (Users.UserID), Nothing when nobody is signed in
    Public Shared Function CurrentUserID() As Object
        Return ew_Session(EW_SESSION_USER_ID)
    End Function

    ' Current parent user ID (Users.CompanyID)
    Public Shared Function CurrentParentUserID() As Object
        Return ew_Session(EW_SESSION_PARENT_USER_ID)
    End Function

    ' Current user level: -1 administrator, -2 nobody signed in
    Public Shared Function CurrentUserLevel() As Integer
        If ew_Session(EW_SESSION_USER_LEVEL) Is Nothing Then Return -2
        Return ew_ConvertToInt(ew_Session(EW_SESSION_USER_LEVEL))
    End Function

    ' Global Page Loading event
    Public Sub Page_Loading()
    End Sub

    ' Global Page Unloaded event
    Public Sub Page_Unloaded()
    End Sub

    '
    ' Page object base class
    '
    Public Class AspNetMakerPage
        Public m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Public m_Page As AspNetMakerPage
        Public m_PageID As String
        Public m_PageObjName As String
        Public m_PageObjTypeName As String
        Public m_TableName As String
        Public m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property

        Public Property Language() As cLanguage
            Get
                Return m_ParentPage.Language
            End Get
            Set(ByVal v As cLanguage)
                m_ParentPage.Language = v
            End Set
        End Property

        Public Property Security() As cAdvancedSecurity
            Get
                Return m_ParentPage.Security
            End Get
            Set(ByVal v As cAdvancedSecurity)
                m_ParentPage.Security = v
            End Set
        End Property

        Public Property Conn() As cConnection
            Get
                Return m_ParentPage.Conn
            End Get
            Set(ByVal v As cConnection)
                m_ParentPage.Conn = v
            End Set
        End Property

        Public Property ObjForm() As cFormObj
            Get
                Return m_ParentPage.ObjForm
            End Get
            Set(ByVal v As cFormObj)
                m_ParentPage.ObjForm = v
            End Set
        End Property
    End Class

    '
    ' Posted form values
    '
    Public Class cFormObj
        ' Row index for grid forms; -1 when the form holds one record
        Public Index As Integer = -1

        Public Function GetValue(ByVal name As String) As String
            Return HttpContext.Current.Request.Form(name)
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            Return HttpContext.Current.Request.Form(name) IsNot Nothing
        End Function
    End Class
End Class
