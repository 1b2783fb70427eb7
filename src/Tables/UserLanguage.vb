' Table class of [dbo].[UserLanguage]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Table object for UserLanguage. LanguageCode is its only text column; the others are Int32
    ''' IDs and DateTime stamps, and UserLanguageID is the key.
    ''' </summary>
    Public Class cUserLanguage
        Inherits cTable

        Public UserLanguageID As cField
        Public CompanyID As cField
        Public LanguageCode As cField
        Public UserID As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New(page, "UserLanguage")
            UserLanguageID = AddField("UserLanguageID", TypeCode.Int32)
            CompanyID = AddField("CompanyID", TypeCode.Int32)
            LanguageCode = AddField("LanguageCode", TypeCode.String)
            UserID = AddField("UserID", TypeCode.Int32)
            UserID_Add = AddField("UserID_Add", TypeCode.Int32)
            Date_Add = AddField("Date_Add", TypeCode.DateTime)
            UserID_Edit = AddField("UserID_Edit", TypeCode.Int32)
            Date_Edit = AddField("Date_Edit", TypeCode.DateTime)
            ' Unlike ClientContactType and SiteManagement, no SqlOrderByDefault is set here, so
            ' lists get no default order from this class.
            KeyField = UserLanguageID
        End Sub
    End Class
End Class
