' Shared helper functions that the pages call by simple name.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Query string value, "" when absent
    Public Shared Function ew_Get(ByVal name As String) As String
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    ' Posted form value, "" when absent
    Public Shared Function ew_Post(ByVal name As String) As String
        Return If(HttpContext.Current.Request.Form(name), "")
    End Function

    ' Session value by name
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        HttpContext.Current.Response.End()
    End Sub

    ' Write the response headers: no caching unless asked, and the download headers of an export
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim Response As HttpResponse = HttpContext.Current.Response
        If Not cache Then
            Response.Cache.SetCacheability(HttpCacheability.NoCache)
            Response.Cache.SetNoStore()
        End If
        Response.ContentType = "text/html"
        Response.Charset = "utf-8"
        Dim sExt As String = ""
        Select Case gsExport
            Case "html"
                sExt = ".html"
            Case "excel"
                Response.ContentType = "application/vnd.ms-excel"
                sExt = ".xls"
            Case "word"
                Response.ContentType = "application/vnd.ms-word"
                sExt = ".doc"
        End Select
        If sExt <> "" Then Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & sExt)
    End Sub

    ' Nothing, DBNull and blank strings are empty
    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        If value Is Nothing OrElse IsDBNull(value) Then Return True
        Return Convert.ToString(value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    ' Compare as text, ignoring case
    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    ' Compare as text
    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim())
    End Function

    ' Integer value, 0 when the value is not a number or is outside the Integer range
    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
        Dim d As Double = Fix(Convert.ToDouble(value))
        If Not (d >= Integer.MinValue AndAlso d <= Integer.MaxValue) Then Return 0
        Return Convert.ToInt32(d)
    End Function

    ' Boolean value: True, non-zero numbers, "true", "y", "yes" and "on"
    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If value Is Nothing OrElse IsDBNull(value) Then Return False
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim s As String = Convert.ToString(value).Trim().ToLowerInvariant()
        If IsNumeric(s) Then Return Convert.ToDouble(s) <> 0
        Return s = "true" OrElse s = "y" OrElse s = "yes" OrElse s = "on"
    End Function

    ' Quote marks doubled for a SQL literal
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ' Encode for a double-quoted JavaScript string
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("</", "<\/")
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return ew_HtmlEncode(caption)
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' Append a message, one per line
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        If ew_Empty(msgtoadd) Then Exit Sub
        If ew_NotEmpty(msg) Then msg &= "<br>"
        msg &= msgtoadd
    End Sub

    ' Join a filter with AND
    Public Shared Sub ew_AddFilter(ByRef filter As String, ByVal newfilter As String)
        If ew_Empty(newfilter) Then Exit Sub
        If ew_NotEmpty(filter) Then
            filter = "(" & filter & ") AND (" & newfilter & ")"
        Else
            filter = newfilter
        End If
    End Sub

    ' File name of the current page
    Public Shared Function ew_CurrentPage() As String
        Return ew_GetPageName(HttpContext.Current.Request.FilePath)
    End Function

    ' Path and query string of the current request
    Public Shared Function ew_CurrentUrl() As String
        Return HttpContext.Current.Request.RawUrl
    End Function

    ' File name of a URL, without the query string
    Public Shared Function ew_GetPageName(ByVal url As String) As String
        Dim s As String = Convert.ToString(url).Split("?"c)(0)
        Return s.Substring(s.LastIndexOf("/") + 1)
    End Function

    ' Absolute URL of a URL relative to the current request
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        If ew_Empty(url) OrElse url.Contains("://") OrElse url.StartsWith("mailto:") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function

    ' E-mail address check; an empty value passes
    Public Shared Function ew_CheckEmail(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return True
        Return System.Text.RegularExpressions.Regex.IsMatch(Convert.ToString(value).Trim(), "^[\w.%+'-]+@[\w-]+(\.[\w-]+)*\.[A-Za-z]{2,}$")
    End Function

    ' Date formats by code: 7 = dd/MM/yyyy, 11 = dd/MM/yyyy HH:mm:ss
    Private Shared Function ew_DateFormat(ByVal namedformat As Integer) As String
        If namedformat = 11 Then Return "dd/MM/yyyy HH:mm:ss"
        Return "dd/MM/yyyy"
    End Function

    ' Format a date value; a value that is not a date is returned as it is
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal namedformat As Integer) As Object
        If TypeOf value Is DateTime Then Return CDate(value).ToString(ew_DateFormat(namedformat), Globalization.CultureInfo.InvariantCulture)
        Return value
    End Function

    ' Read a date in the format of the code back; text that does not match is returned as it is
    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal namedformat As Integer) As Object
        Dim dt As DateTime
        Dim formats() As String = {ew_DateFormat(namedformat), "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss"}
        If DateTime.TryParseExact(Convert.ToString(value).Trim(), formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return dt
        Return value
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    ' No temporary images are made, so there is nothing to delete
    Public Shared Sub ew_DeleteTmpImages()
    End Sub
End Class
