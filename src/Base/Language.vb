' Phrases and captions from the language file site/admin/lang/english.xml.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Class cLanguage
        ''' <summary>
        ''' Shared by all instances: the first constructor loads the file once and later instances
        ''' reuse the same document.
        ''' </summary>
        Private Shared m_Doc As System.Xml.XmlDocument

        Public Sub New(ByVal APage As AspNetMakerPage)
            If m_Doc Is Nothing Then
                ' The document is stored only after Load succeeds, so a failed load leaves m_Doc
                ' Nothing and the next constructor tries again.
                Dim doc As New System.Xml.XmlDocument()
                doc.Load(HttpContext.Current.Server.MapPath("~/admin/lang/english.xml"))
                m_Doc = doc
            End If
        End Sub

        Private Function Lookup(ByVal xpath As String) As String
            Dim node As System.Xml.XmlNode = m_Doc.SelectSingleNode(xpath)
            If node Is Nothing Then Return ""
            Return node.Attributes("value").Value
        End Function

        ' An id as a quoted XPath literal (ids are plain names; a quote mark in one is dropped)
        Private Shared Function Quoted(ByVal s As String) As String
            ' For example, Log'in becomes 'Login', so the id cannot end the XPath literal early.
            Return "'" & Convert.ToString(s).Replace("'", "") & "'"
        End Function

        Public Function Phrase(ByVal Id As String) As String
            ' Phrase("Login") looks up /ew-language/global/phrase[@id='Login'] and returns its
            ' value attribute, or "" when no such element exists.
            Return Lookup("/ew-language/global/phrase[@id=" & Quoted(Id) & "]")
        End Function

        Public Function TablePhrase(ByVal TblVar As String, ByVal Id As String) As String
            Return Lookup("/ew-language/table[@id=" & Quoted(TblVar) & "]/phrase[@id=" & Quoted(Id) & "]")
        End Function

        Public Function FieldPhrase(ByVal TblVar As String, ByVal FldVar As String, ByVal Id As String) As String
            Return Lookup("/ew-language/table[@id=" & Quoted(TblVar) & "]/field[@id=" & Quoted(FldVar) & "]/phrase[@id=" & Quoted(Id) & "]")
        End Function
    End Class
End Class
