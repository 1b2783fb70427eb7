' Table class of [dbo].[SiteManagement]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Table object for SiteManagement, with paired EN and AR columns for title, views and sort
    ''' order. SiteManagementID is the key.
    ''' </summary>
    Public Class cSiteManagement
        Inherits cTable

        Public SiteManagementID As cField
        Public TitleEN As cField
        Public TitleAR As cField
        Public ViewsEN As cField
        Public ViewsAR As cField
        Public SortEN As cField
        ''' <summary>
        ''' SortAR is registered the same way as SortEN, but only SortEN feeds the default order set
        ''' below.
        ''' </summary>
        Public SortAR As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New(page, "SiteManagement")
            SiteManagementID = AddField("SiteManagementID", TypeCode.Int32)
            TitleEN = AddField("TitleEN", TypeCode.String)
            TitleAR = AddField("TitleAR", TypeCode.String)
            ViewsEN = AddField("ViewsEN", TypeCode.Int32)
            ViewsAR = AddField("ViewsAR", TypeCode.Int32)
            SortEN = AddField("SortEN", TypeCode.Int32)
            SortAR = AddField("SortAR", TypeCode.Int32)
            KeyField = SiteManagementID
            ' Rows are listed in their English sort order unless the user sorts by a column
            SqlOrderByDefault = "[SortEN] ASC"
        End Sub
    End Class
End Class
