' The web site and sites 1 to 3 (1 links to 2 and 3, 2 to 3 and 1) are served by tests/run.
Public Class WebCrawlerTests
    ''' <summary>
    ''' Each call builds a fresh App, which becomes Application.Current; DocumentUri is set before
    ''' Start raises Startup and Loaded.
    ''' </summary>
    Private Shared Function Open() As MainPage
        HtmlPage.Document.DocumentUri = New Uri("http://127.0.0.1:8080/")
        Dim app As New App()
        app.Start()
        Return app.RootVisual
    End Function

    ''' <summary>
    ''' Passing a page reuses it and its diagram; work happens only while Run drains the dispatcher
    ''' queue, and the second click stops the crawl.
    ''' </summary>
    Private Shared Function Crawl(site As String, seconds As Integer, Optional page As MainPage = Nothing) As MainPage
        If page Is Nothing Then page = Open()
        page.url.Text = site
        page.go.OnClick()
        Deployment.Current.Dispatcher.Run(TimeSpan.FromSeconds(seconds))
        page.go.OnClick()
        Return page
    End Function

    <Fact>
    Public Sub CrawlDrawsEachSiteOnceFromTheSiteThatLedToIt()
        ' Site 1 leads to 2 and 3; site 2's links to 3 and 1 add nothing, as both are already
        ' drawn.
        Assert.Equal({"localhost:8001 localhost:8002", "localhost:8001 localhost:8003"},
                     Crawl("localhost:8001", 5).diagram.Links.Select(Function(link) link.Origin.Text + " " + link.Destination.Text))
    End Sub

    <Fact>
    Public Sub PageStartsIdleAndGoAgainStopsTheCrawl()
        Dim page As MainPage = Open()
        Assert.Equal("www.silverlight.net", page.url.Text)
        page.go.OnClick()
        Assert.Equal("stop", page.go.Content)
        page.go.OnClick()
        Assert.Equal("go", page.go.Content)
        Deployment.Current.Dispatcher.Run(TimeSpan.FromSeconds(3))
        Assert.Equal("Idle", page.status.Text)
    End Sub

    <Fact>
    Public Sub GetLinksAnswersTheLinkedSitesOneALine()
        Assert.Equal("localhost:8003" + vbLf + "localhost:8001" + vbLf,
                     New WebClient().DownloadString("http://127.0.0.1:8080/GetLinks.aspx?url=http://localhost:8002"))
    End Sub

    <Fact>
    Public Sub FailedRequestIsReportedToThePage()
        Dim errors As New IO.StringWriter()
        Console.SetError(errors)
        ' Port 8009 is not among the served sites, so the first crawl fails; its error must reach
        ' standard error yet be handled, or Report would rethrow it out of Run.
        Assert.NotEmpty(Crawl("localhost:8001", 4, Crawl("localhost:8009", 3)).diagram.Links)
        Assert.Contains("throw new Error(""Unhandled Error in Silverlight Application ", errors.ToString())
    End Sub
End Class
