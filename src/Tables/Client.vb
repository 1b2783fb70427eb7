' Table class of [dbo].[Client]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Table object for the Client table. The constructor registers each column as a cField and
    ''' makes ClientID the key. SetupFieldTitles can then put titles on the input fields.
    ''' </summary>
    Public Class cClient
        Inherits cTable

        Public ClientID As cField
        Public CompanyID As cField
        Public RegisteredFromApplicationID As cField
        Public ClientName As cField
        Public ClientCityID As cField
        Public ClientMail As cField
        Public RegisterDate As cField
        Public UserID As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        ' Add page state
        Public SendEmail As Boolean = False
        Public CancelMessage As String = ""
        Public EventCancelled As Boolean = False

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New(page, "Client")
            ClientID = AddField("ClientID", TypeCode.Int32)
            CompanyID = AddField("CompanyID", TypeCode.Int32)
            RegisteredFromApplicationID = AddField("RegisteredFromApplicationID", TypeCode.Int32)
            ClientName = AddField("ClientName", TypeCode.String)
            ClientCityID = AddField("ClientCityID", TypeCode.Int32)
            ClientMail = AddField("ClientMail", TypeCode.String)
            ' Only ClientMail gets its own default error text in this constructor; the other
            ' fields keep whatever AddField gave them.
            ClientMail.FldDefaultErrMsg = "Incorrect email"
            RegisterDate = AddField("RegisterDate", TypeCode.DateTime)
            UserID = AddField("UserID", TypeCode.Int32)
            UserID_Add = AddField("UserID_Add", TypeCode.Int32)
            Date_Add = AddField("Date_Add", TypeCode.DateTime)
            UserID_Edit = AddField("UserID_Edit", TypeCode.Int32)
            Date_Edit = AddField("Date_Edit", TypeCode.DateTime)
            ' KeyField takes the cField object that AddField returned, so this line has to come
            ' after ClientID is assigned; set any earlier, it would hold Nothing.
            KeyField = ClientID
        End Sub

        ' Gives the form's input fields their titles (FldTitle in the language file), if any
        Public Sub SetupFieldTitles()
            ' Only these five fields get a title. ClientID, CompanyID, RegisterDate and the four
            ' Add/Edit user and date fields are left without one.
            For Each fld As cField In New cField() {RegisteredFromApplicationID, ClientName, ClientCityID, ClientMail, UserID}
                ' An empty FldTitle leaves EditAttrs untouched, so no empty title attribute is
                ' written.
                If fld.FldTitle <> "" Then fld.EditAttrs("title") = fld.FldTitle
            Next
        End Sub
    End Class
End Class
