Namespace ASP

    ''' <summary>
    ''' Compiled master page: the page skeleton with the ContentPlaceHolder "Content" that the
    ''' pages fill through AddContentTemplate("Content", ...). While a list page exports, only a
    ''' minimal document goes around the content.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class masterpage
        Inherits Global.masterpage

        Private Content As System.Web.UI.WebControls.ContentPlaceHolder
        Private __Template_Content As ITemplate

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/admin/masterpage.master"
            ' The runtime checks each page's content template name against this list (lower case).
            Me.ContentPlaceHolders.Add("content")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlContent() As System.Web.UI.WebControls.ContentPlaceHolder
            Dim __ctrl As New System.Web.UI.WebControls.ContentPlaceHolder()
            Me.Content = __ctrl
            __ctrl.ID = "Content"
            ' The page's template (copied here by the runtime before the tree is built) goes into
            ' the placeholder; with no template the placeholder stays empty.
            If Me.ContentTemplates IsNot Nothing Then
                Me.__Template_Content = CType(Me.ContentTemplates("Content"), ITemplate)
            End If
            If Me.__Template_Content IsNot Nothing Then
                Me.InstantiateInContentPlaceHolder(__ctrl, Me.__Template_Content)
            End If
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As masterpage)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControlContent())
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render))
        End Sub

        ''' <summary>
        ''' Writes the document around the placeholder. The export type is known only after the
        ''' page's Page_Load, so it is read here, at render time.
        ''' </summary>
        Private Sub __Render(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Dim sExport As String = ExportType
            If sExport = "" Then
                __w.Write("<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf)
                __w.Write("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf)
                __w.Write("<title>Travel System Centralized</title>" & vbCrLf)
                __w.Write("<link rel=""stylesheet"" type=""text/css"" href=""ew.css"" />" & vbCrLf)
                __w.Write("<script type=""text/javascript"" src=""ew.js""></script>" & vbCrLf)
                __w.Write("</head>" & vbCrLf & "<body>" & vbCrLf)
                __w.Write("<div class=""ewHeader""><span class=""ewSiteTitle"">Travel System Centralized</span>")
                __w.Write("<a href=""ClientContactTypelist.aspx"">Client Contact Type</a>")
                __w.Write("<a href=""UserLanguagelist.aspx"">User Language</a>")
                __w.Write("<a href=""SiteManagementlist.aspx"">Site Management</a>")
                __w.Write("<a href=""Clientadd.aspx"">Add Client</a>")
                __w.Write("</div>" & vbCrLf & "<div class=""ewContent"">" & vbCrLf)
                parameterContainer.Controls(0).RenderControl(__w)
                __w.Write(vbCrLf & "</div>" & vbCrLf & "<div class=""ewFooter"">Travel System Centralized &middot; administration</div>" & vbCrLf)
                __w.Write("</body>" & vbCrLf & "</html>" & vbCrLf)
            ElseIf sExport = "print" Then
                ' Printer friendly: the stylesheet, no script and no chrome.
                __w.Write("<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf)
                __w.Write("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf)
                __w.Write("<title>Travel System Centralized</title>" & vbCrLf)
                __w.Write("<link rel=""stylesheet"" type=""text/css"" href=""ew.css"" />" & vbCrLf)
                __w.Write("</head>" & vbCrLf & "<body>" & vbCrLf)
                parameterContainer.Controls(0).RenderControl(__w)
                __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Else
                ' File exports (html, excel, word): a bare document; the headers come from ew_Header.
                __w.Write("<html><head><meta charset=utf-8></head><body>" & vbCrLf)
                parameterContainer.Controls(0).RenderControl(__w)
                __w.Write(vbCrLf & "</body></html>" & vbCrLf)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class

End Namespace
