Imports System.Net
Imports System.Net.Http
Imports Xunit

''' <summary>The site answers at all: the sign-in page is served (or redirects).</summary>
Public Class SmokeTests
    ''' <summary>Site root; host/test sets SITE_URL when it uses another port.</summary>
    Public Shared ReadOnly Property SiteUrl As String
        Get
            Dim url As String = Environment.GetEnvironmentVariable("SITE_URL")
            Return If(String.IsNullOrEmpty(url), "http://127.0.0.1:8080", url.TrimEnd("/"c))
        End Get
    End Property

    <Fact>
    Public Async Function SignInPageAnswers() As Task
        Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            Dim response As HttpResponseMessage = Await client.GetAsync(SiteUrl & "/admin/login.aspx")
            Dim code As Integer = CInt(response.StatusCode)
            Assert.True(code = 200 OrElse (code >= 300 AndAlso code < 400), "GET /admin/login.aspx answered " & code)
        End Using
    End Function
End Class
