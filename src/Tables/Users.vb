' Table class of [dbo].[Users], the user table
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cUsers
        Inherits cTable

        Public UserID As cField
        Public CompanyID As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New(page, "Users")
            UserID = AddField("UserID", TypeCode.Int32)
            CompanyID = AddField("CompanyID", TypeCode.Int32)
            KeyField = UserID
        End Sub

        ' Limits filter to the signed-in user's company ([CompanyID] = parent user ID); the
        ' administrator sees every user
        Public Function AddUserIDFilter(ByVal filter As String) As String
            If CurrentUserLevel() = -1 Then Return filter
            Dim sFilter As String = filter
            Dim n As Long
            If Long.TryParse(Convert.ToString(CurrentParentUserID()).Trim(), n) Then
                ew_AddFilter(sFilter, CompanyID.FldExpression & " = " & n.ToString())
            Else
                ew_AddFilter(sFilter, "(0=1)")
            End If
            Return sFilter
        End Function
    End Class
End Class
