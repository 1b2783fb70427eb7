Namespace ASP

    ''' <summary>
    ''' Page class of the sign-in page, drawn inside the master page's "Content" placeholder. It
    ''' has no string resource: its markup is written here.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class login
        Inherits Global.login

        ''' <summary>
        ''' Sets the page's application-relative path; the relative MasterPageFile set in
        ''' __BuildControlTree is resolved against this folder, so it names
        ''' ~/admin/masterpage.master.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/admin/login.aspx"
        End Sub

        ''' <summary>
        ''' Builds the template that the master page instantiates inside its Content placeholder; it
        ''' adds no child controls and only hands rendering to __RenderContent, so everything this
        ''' page shows comes from that method.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' The title, the messages and the sign-in form (it posts back to this page).
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
            __w.Write(Language.Phrase("Login"))
            __w.Write("</p>" & vbCrLf)
            LoginPage.ShowMessage()
            __w.Write(vbCrLf & "<form name=""flogin"" id=""flogin"" action=""login.aspx"" method=""post"">" & vbCrLf)
            __w.Write("<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
            __w.Write(vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader""><label for=""username"">")
            __w.Write(Language.Phrase("Username"))
            __w.Write("</label></td>" & vbCrLf & vbTab & vbTab & "<td><input type=""text"" name=""username"" id=""username"" size=""20"" maxlength=""50"" value=""")
            ' The current value lands inside a double-quoted attribute, so it goes through
            ' ew_HtmlEncode; a quote mark in it becomes an entity instead of ending the attribute.
            __w.Write(ew_HtmlEncode(LoginPage.Username))
            __w.Write(""" /></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            __w.Write(vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader""><label for=""password"">")
            __w.Write(Language.Phrase("Password"))
            ' The password box is always written with an empty value, so a password is never
            ' echoed back into the markup.
            __w.Write("</label></td>" & vbCrLf & vbTab & vbTab & "<td><input type=""password"" name=""password"" id=""password"" size=""20"" maxlength=""50"" value="""" /></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            __w.Write(vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><label><input type=""checkbox"" name=""rememberme"" id=""rememberme"" value=""1""")
            ' The checkbox is ticked only while LoginPage.RememberMe is True.
            If LoginPage.RememberMe Then __w.Write(" checked=""checked""")
            __w.Write(" />&nbsp;")
            __w.Write(Language.Phrase("RememberMe"))
            __w.Write("</label></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            __w.Write("</table>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnLogin"" id=""btnLogin"" value=""")
            ' ew_BtnCaption HTML-encodes the phrase, since it is placed in the submit button's
            ' value attribute.
            __w.Write(ew_BtnCaption(Language.Phrase("Login")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' The script comes after the form so the username input exists when it runs; the if
            ' test skips focusing when no such element is found.
            __w.Write("<script type=""text/javascript"">" & vbCrLf & "var f = document.getElementById(""username""); if (f) f.focus();" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As login)
            ' Code page 65001 is UTF-8, which matches the charset the master page declares in its
            ' meta tag.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the content template under the name Content, which the runtime matches
            ' against the master's placeholder list; the builder calls __BuildControlContent when
            ' the master fills its placeholder.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first, then the tree with master page and content template
            ' is built.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1350632471
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
