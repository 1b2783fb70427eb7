''' <summary>A browser on the running site: keeps its cookies and follows redirects itself, so a
''' test sees where it ended.</summary>
Public Class Browser
    Implements IDisposable

    ''' <summary>Site root; host/test sets SITE_URL.</summary>
    Public Shared ReadOnly Property SiteUrl As String
        Get
            Dim url As String = Environment.GetEnvironmentVariable("SITE_URL")
            Return If(String.IsNullOrEmpty(url), "http://127.0.0.1:8080", url.TrimEnd("/"c))
        End Get
    End Property

    Public ReadOnly Cookies As New CookieContainer()
    Private ReadOnly Client As HttpClient
    ''' <summary>Where the last request ended, after redirects.</summary>
    Public Url As Uri
    ''' <summary>The last response (after redirects).</summary>
    Public Response As HttpResponseMessage

    Public Sub New()
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = False})
    End Sub

    ''' <summary>A browser signed in through the sign-in form.</summary>
    Public Shared Function SignedIn(user As String, password As String) As Browser
        Dim b As New Browser()
        b.Post("/admin/login.aspx", "username", user, "password", password)
        Return b
    End Function

    Public Function [Get](path As String) As String
        Return Send(HttpMethod.Get, New Uri(New Uri(SiteUrl), path), Nothing)
    End Function

    ''' <summary>Posts name/value pairs as a form.</summary>
    Public Function Post(path As String, ParamArray fields() As String) As String
        Dim pairs As New List(Of KeyValuePair(Of String, String))
        For i As Integer = 0 To fields.Length - 2 Step 2
            pairs.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return Send(HttpMethod.Post, New Uri(New Uri(SiteUrl), path), New FormUrlEncodedContent(pairs))
    End Function

    Private Function Send(method As HttpMethod, uri As Uri, content As HttpContent) As String
        For i As Integer = 1 To 10
            Dim request As New HttpRequestMessage(method, uri) With {.Content = content}
            Response = Client.SendAsync(request).GetAwaiter().GetResult()
            Url = uri
            Dim code As Integer = CInt(Response.StatusCode)
            If code < 300 OrElse code >= 400 Then Exit For
            uri = New Uri(uri, Response.Headers.Location)
            method = HttpMethod.Get
            content = Nothing
        Next
        Return Response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
    End Function

    ''' <summary>The page name the last request ended on, e.g. "login.aspx".</summary>
    Public ReadOnly Property PageName As String
        Get
            Return Url.Segments(Url.Segments.Length - 1)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Dispose()
    End Sub
End Class
