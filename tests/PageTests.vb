Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The site as the README starts it, on ports of its own, stopped when the tests end.
''' </summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Requests use paths relative to this base; its port matches the PORT value the constructor
    ''' gives the start script.
    ''' </summary>
    Public ReadOnly Client As New HttpClient() With {.BaseAddress = New Uri("http://127.0.0.1:8091/")}
    Private ReadOnly Server As Process

    Public Sub New()
        ' Running the script under setsid puts it and its children in their own process group,
        ' whose id Dispose uses to stop the whole tree at once.
        Dim start As New ProcessStartInfo("setsid", "bash ../../../../start") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        start.EnvironmentVariables("PORT") = "8091"
        start.EnvironmentVariables("FASTCGI_PORT") = "9091"
        Server = Process.Start(start)
        ' The constructor polls the page once a second for up to five minutes before failing the
        ' fixture.
        Dim deadline = Date.Now.AddMinutes(5)
        Do
            ' If the script exits before the page answers, waiting longer cannot help, so the
            ' fixture fails at once.
            Assert.False(Server.HasExited, "the site did not start")
            Try
                ' A refused connection surfaces through Result as an AggregateException and is
                ' retried; a non-success status is retried too.
                If Client.GetAsync(PagePath).Result.IsSuccessStatusCode Then Exit Do
            Catch ex As AggregateException
            End Try
            Assert.True(Date.Now < deadline, "the site did not answer")
            Threading.Thread.Sleep(1000)
        Loop
    End Sub

    Public Const PagePath = "error/buildupdateerror.aspx"

    ''' <summary>
    ''' Any status other than 200 fails the test, so tests that expect an error response call Client
    ''' directly.
    ''' </summary>
    Public Function [Get](path As String) As String
        Dim response = Client.GetAsync(path).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The negative id sends TERM to every process in the group, and "--" keeps kill from
        ' reading "-id" as an option; the fixture then waits for the script itself to exit.
        Process.Start("kill", "-TERM -- -" & Server.Id).WaitForExit()
        Server.WaitForExit()
    End Sub
End Class

''' <summary>
''' xUnit builds one Site for all tests in this class and disposes it after the last one.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub ShowsTheUpgradeErrorDecodedAndEncoded()
        ' "%2526" is URL-decoded once into "%26", the page decodes it again into "&", and HTML
        ' encoding then renders it as "&amp;".
        Dim page = Site.Get(Site.PagePath & "?ErrorCode=Disk%20full%20%2526%20more&stacktrace=at%20Upgrade.Run()")
        Assert.Contains("<strong>Error: </strong></span><span id=""ErrorContent"">Disk full &amp; more</span>", page)
        Assert.Contains("<strong>Stack Trace: </strong></span><span id=""StackTraceContent"">at Upgrade.Run()</span>", page)

        ' With no query values both spans render empty rather than being dropped.
        page = Site.Get(Site.PagePath)
        Assert.Contains("<strong>Error: </strong></span><span id=""ErrorContent""></span>", page)
        Assert.Contains("<strong>Stack Trace: </strong></span><span id=""StackTraceContent""></span>", page)
    End Sub

    <Fact>
    Public Sub ShowsTheDatabaseSchemaError()
        Dim page = Site.Get(Site.PagePath & "?ErrorCode=BadPasswordStrengthIndicator")
        Assert.Contains("<span id=""ErrorContent"">Database Schema Error</span>", page)
        Assert.Contains("<strong>Description: </strong></span><span id=""StackTraceContent"">It appears the database upgrade scripts have not been executed for Build 5100.", page)
        ' The schema error shows a Description label in the stack trace span in place of the Stack
        ' Trace label.
        Assert.DoesNotContain("Stack Trace:", page)
    End Sub

    <Fact>
    Public Sub ShowsThePermissionStepsOnlyForTheWebConfigChanges()
        Dim page = Site.Get(Site.PagePath & "?Method=ApplyWebConfigChanges")
        Assert.Contains("<span id=""WebConfigPermissions"">", page)
        Assert.Contains("apply Modify NTFS permissions for the NETWORK SERVICE account", page)

        page = Site.Get(Site.PagePath & "?Method=Other")
        Assert.DoesNotContain("WebConfigPermissions", page)
        Assert.DoesNotContain("NETWORK SERVICE", page)
    End Sub

    <Fact>
    Public Sub HeadLinksStylesAndScriptsThatAreServed()
        Dim page = Site.Get(Site.PagePath)
        ' Cutting at "</head>" checks that the styles and pageLoad script sit in the head, not
        ' just somewhere on the page.
        Dim head = page.Substring(0, page.IndexOf("</head>"))
        Assert.Contains("href=""../App_Themes/stylesheet-8000.css"" rel=""stylesheet""", head)
        Assert.Contains("<style type=""text/css"">", head)
        Assert.Contains("function pageLoad()", head)
        Assert.Contains("src=""../images/black-error-16.png""", page)
        Site.Get("App_Themes/stylesheet-8000.css")
        Site.Get("images/black-error-16.png")

        ' Script URLs are root-relative; the group drops the leading slash so they resolve against
        ' the client's base address.
        Dim scripts = Regex.Matches(page, "src=""/(ScriptResource\.axd[^""]*)""")
        Assert.NotEmpty(scripts)
        For Each script As Match In scripts
            ' Attribute values carry "&amp;" between query parameters, so they are HTML-decoded
            ' before being requested.
            Assert.Contains("Sys", Site.Get(WebUtility.HtmlDecode(script.Groups(1).Value)))
        Next
        Assert.Contains("Sys.Application.initialize();", page)
        Assert.Contains("getInstance()._updateControls([], [], [], 3600);", page)
    End Sub

    <Fact>
    Public Sub RefusesADangerousQueryValue()
        ' Client is used directly because Get would fail on the expected 500.
        Dim response = Site.Client.GetAsync(Site.PagePath & "?ErrorCode=%3Cscript%3E").Result
        Dim page = response.Content.ReadAsStringAsync().Result
        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
        Assert.Contains("HttpRequestValidationException", page)
        Assert.DoesNotContain("An Error Has Occurred", page)
    End Sub

    <Fact>
    Public Sub PostBackKeepsTheErrorInItsEncryptedViewState()
        Dim page = Site.Get(Site.PagePath & "?ErrorCode=BadPasswordStrengthIndicator&Method=ApplyWebConfigChanges")
        Dim viewState = Regex.Match(page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        ' The base64-decoded view state must not hold the error text in plain form.
        Assert.DoesNotContain("Database Schema Error", Text.Encoding.UTF8.GetString(Convert.FromBase64String(viewState)))

        ' Posted without the query string, the page can only show the error from its view state.
        Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"__VIEWSTATE", viewState}, {"__EVENTTARGET", ""}, {"__EVENTARGUMENT", ""}})
        ' No query string is sent, so the shown error and permission steps can only come from the
        ' posted view state.
        Dim response = Site.Client.PostAsync(Site.PagePath, form).Result
        page = response.Content.ReadAsStringAsync().Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Assert.Contains("<span id=""ErrorContent"">Database Schema Error</span>", page)
        Assert.Contains("<strong>Description: </strong>", page)
        Assert.Contains("<span id=""WebConfigPermissions"">", page)
    End Sub

End Class
