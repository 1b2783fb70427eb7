' Renders the admin page for adding a client record by plugging a render callback into the master
' page's content area. The constructor sets the page's path and, once per process through the
' shared flag, loads the string resource and the file dependency list. FrameworkInitialize then
' points at that resource, builds the control tree and attaches the dependencies, so the
' constructor's shared setup has to run first. The tree build registers a template for the
' "Content" placeholder whose builder installs __RenderContent. At render time __RenderContent
' streams the validation script, heading, form rows and submit button, reading captions, values
' and options from the inherited Client, Client_add and Language members.
Imports System.Data.OleDb
Imports System.Collections.Specialized

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class Clientadd
    Inherits Global.Clientadd

    ''' <summary>
    ''' Set after the first construction so later instances reuse the shared resource and dependency
    ''' objects instead of rebuilding them.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Loaded once in the constructor; FrameworkInitialize hands it to SetStringResourcePointer,
    ''' and WriteUTF8ResourceString copies static markup slices out of it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Built once from the dependency path array and attached to every instance in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/admin/Clientadd.aspx"
        ' Only the first instance in the process fills the shared fields; later instances skip
        ' straight to the timeout setting.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' The bound of 5 gives six slots, and all six are filled below: the page, the menu
            ' control, the master page and the code file of each.
            Dim dependencies(5) As String
            dependencies(0) = "~/admin/Clientadd.aspx"
            dependencies(1) = "~/admin/ewmenu.ascx"
            dependencies(2) = "~/admin/ewmenu.ascx.vb"
            dependencies(3) = "~/admin/masterpage.master"
            dependencies(4) = "~/admin/masterpage.master.vb"
            dependencies(5) = "~/admin/Clientadd.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Set on every instance, outside the once-only block; ScriptTimeout is measured in
        ' seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' Instead of adding child controls, this replaces the placeholder control's rendering with
        ' __RenderContent, so the content is written straight to the output at render time.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' Static markup comes from the shared resource by offset and length, and the dynamic
        ' writes fill the gaps between slices, so the order of writes defines the final page.
        Me.WriteUTF8ResourceString(__w, 8812, 803, True)
        ' Each caption is JavaScript-encoded because it lands inside a quoted string literal in
        ' the validation script. The literal after it closes that string and opens the next
        ' required-field check.
        __w.Write(ew_JsEncode2(Client.RegisteredFromApplicationID.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ClientName""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Client.ClientName.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ClientCityID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Client.ClientCityID.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ClientMail""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Client.ClientMail.FldCaption))
        ' ClientMail gets a second check. After the required test, a non-hidden field must also
        ' pass the email format check, and its error text is the field's own error message rather
        ' than the required-field phrase.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ClientMail""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckEmail(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
        __w.Write(ew_JsEncode2(Client.ClientMail.FldErrMsg))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_UserID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Client.UserID.FldCaption))
        Me.WriteUTF8ResourceString(__w, 9615, 1106, True)
        ' Turns on the client-side checks built above for the Client_add form object.
        __w.Write(vbCrLf & "Client_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 10721, 779, True)
        ' Heading is the Add phrase, a non-breaking space, the table type phrase, then the table
        ' caption.
        __w.Write(Language.Phrase("Add"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(Client.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(Client.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Called at this point so any header and message they produce fall between the back link
        ' and the form markup.
        Client_add.ShowPageHeader()
        Client_add.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 11500, 403, True)
        ' A field row is written only when its Visible flag is set. Each row shows the
        ' required-field indicator after the caption, matching the required checks in the script.
        If Client.RegisteredFromApplicationID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_RegisteredFromApplicationID""")
            __w.Write(Client.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Client.RegisteredFromApplicationID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Client.RegisteredFromApplicationID.CellAttributes)
            __w.Write("><span id=""el_RegisteredFromApplicationID"">" & vbCrLf & "<select id=""x_RegisteredFromApplicationID"" name=""x_RegisteredFromApplicationID""")
            __w.Write(Client.RegisteredFromApplicationID.EditAttributes)
            __w.Write(">" & vbCrLf)
            ' Reset for each dropdown and cleared when an option matches the current value.
            emptywrk = True
            ' Options are written only when EditValue is an ArrayList; otherwise the select is
            ' rendered empty. Each entry is an OrderedDictionary whose index 0 holds the option
            ' value and index 1 the display text.
            If ew_IsArrayList(Client.RegisteredFromApplicationID.EditValue) Then
                alwrk = CType(Client.RegisteredFromApplicationID.EditValue, ArrayList)
                For i As Integer = 0 To alwrk.Count - 1
                    odwrk = CType(alwrk(i), OrderedDictionary)
                    ' Marks the option whose value matches CurrentValue. For example, with
                    ' CurrentValue 3 and entries 1, 3 and 7, only the second option gets
                    ' selected="selected".
                    If ew_SameStr(odwrk(0), Client.RegisteredFromApplicationID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    ' The option value is HTML-encoded before it goes into the quoted attribute.
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
            __w.Write(Client.RegisteredFromApplicationID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Plain text input limited to 100 characters, prefilled from EditValue.
        If Client.ClientName.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_ClientName""")
            __w.Write(Client.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Client.ClientName.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Client.ClientName.CellAttributes)
            __w.Write("><span id=""el_ClientName"">" & vbCrLf & "<input type=""text"" name=""x_ClientName"" id=""x_ClientName"" size=""80"" maxlength=""100"" value=""")
            __w.Write(Client.ClientName.EditValue)
            __w.Write("""")
            __w.Write(Client.ClientName.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Client.ClientName.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Client.ClientCityID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_ClientCityID""")
            __w.Write(Client.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Client.ClientCityID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Client.ClientCityID.CellAttributes)
            __w.Write("><span id=""el_ClientCityID"">" & vbCrLf & "<select id=""x_ClientCityID"" name=""x_ClientCityID""")
            __w.Write(Client.ClientCityID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            ' Same option-building pattern as the application dropdown, driven by the ClientCityID
            ' list and current value.
            If ew_IsArrayList(Client.ClientCityID.EditValue) Then
                alwrk = CType(Client.ClientCityID.EditValue, ArrayList)
                For i As Integer = 0 To alwrk.Count - 1
                    odwrk = CType(alwrk(i), OrderedDictionary)
                    If ew_SameStr(odwrk(0), Client.ClientCityID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
            __w.Write(Client.ClientCityID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Client.ClientMail.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_ClientMail""")
            __w.Write(Client.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Client.ClientMail.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Client.ClientMail.CellAttributes)
            ' Same text-input layout as ClientName, but limited to 50 characters.
            __w.Write("><span id=""el_ClientMail"">" & vbCrLf & "<input type=""text"" name=""x_ClientMail"" id=""x_ClientMail"" size=""80"" maxlength=""50"" value=""")
            __w.Write(Client.ClientMail.EditValue)
            __w.Write("""")
            __w.Write(Client.ClientMail.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Client.ClientMail.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Client.UserID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID""")
            __w.Write(Client.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Client.UserID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Client.UserID.CellAttributes)
            __w.Write("><span id=""el_UserID"">" & vbCrLf & "<select id=""x_UserID"" name=""x_UserID""")
            __w.Write(Client.UserID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            ' Same option-building pattern again, driven by the UserID list and current value.
            If ew_IsArrayList(Client.UserID.EditValue) Then
                alwrk = CType(Client.UserID.EditValue, ArrayList)
                For i As Integer = 0 To alwrk.Count - 1
                    odwrk = CType(alwrk(i), OrderedDictionary)
                    If ew_SameStr(odwrk(0), Client.UserID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
            __w.Write(Client.UserID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the field table and its wrappers, then adds the submit button named btnAction
        ' whose caption comes from the AddBtn phrase.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("AddBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' Placed after the form closes, so any footer output follows the submit button.
        Client_add.ShowPageFooter()
        ' Emits a script block whose body is only comments, left as a place for page-specific
        ' startup code.
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As Clientadd)
        ' Set while the control tree is built, before the content template for the "Content"
        ' placeholder is registered.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template builder is __BuildControlContent, which installs the render delegate rather
        ' than building child controls.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' The page's only parsed child is a line-break literal; all visible content comes through
        ' the content template.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Points at the start of the shared resource, so the offsets used in __RenderContent are
        ' measured from it.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Attaches the shared dependency list built once in the constructor.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a constant, so every instance of this page type reports the same hash.
        Return -1336952861
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Adds nothing of its own; request handling, including the render delegate installed
        ' above, runs in the base implementation.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
