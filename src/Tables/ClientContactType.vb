' Table class of [dbo].[ClientContactType]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cClientContactType
        Inherits cTable

        Public ClientContactTypeID As cField
        Public TypeName As cField
        Public Sort As cField
        Public Show As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New(page, "ClientContactType")
            ClientContactTypeID = AddField("ClientContactTypeID", TypeCode.Int32)
            TypeName = AddField("TypeName", TypeCode.String)
            Sort = AddField("Sort", TypeCode.Int32)
            Show = AddField("Show", TypeCode.Boolean)
            KeyField = ClientContactTypeID
            ' The types are listed in their Sort order unless the user sorts by a column
            SqlOrderByDefault = "[Sort] ASC"
        End Sub
    End Class
End Class
