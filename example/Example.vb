' Does the browser plug-in's part: Example PAGE-ADDRESS SITE SECONDS starts the application on a
' page at PAGE-ADDRESS, types SITE, presses go, runs for SECONDS, presses go again and prints the
' diagram's links and the status line.
Module Example
    Sub Main(args As String())
        HtmlPage.Document.DocumentUri = New Uri(args(0))
        Dim app As New App()
        app.Start()
        Dim page As MainPage = app.RootVisual
        page.url.Text = args(1)
        page.go.OnClick()
        Deployment.Current.Dispatcher.Run(TimeSpan.FromSeconds(args(2)))
        page.go.OnClick()
        For Each link In page.diagram.Links
            Console.WriteLine(link.Origin.Text + " -> " + link.Destination.Text)
        Next
        Console.WriteLine(page.status.Text)
    End Sub
End Module
