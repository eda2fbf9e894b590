' Crawls sites and draws them as a diagram, with one node per site and a link from each page to
' every link it yields. A two-second timer drives the crawl. While running, it queues the typed
' address unless a node already exists for it, then calls Index on the UI thread. Index takes the
' next queued domain, but only when no request is pending; a non-null referer marks a pending
' request. Index highlights that domain's node and asks the server for its links. Parse adds the
' unseen links to the queue and to the diagram, then clears referer so the next tick can continue.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

Imports System.Net
Imports System.Windows.Browser
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout

Public Partial Class MainPage
    Inherits UserControl

    Private WithEvents wc As WebClient
    ''' <summary>
    ''' Holds the sites still to visit, in first-in, first-out order.
    ''' </summary>
    Private domainsToVisit As New List(Of String)()
    Private referer As ShapeNode
    ''' <summary>
    ''' Maps each site string to its node; it also serves as the set of visited sites.
    ''' </summary>
    Private domainToItem As New Dictionary(Of String, ShapeNode)()
    Private stopped As Boolean = True
    Private timer As System.Threading.Timer

    Public Sub New()

        InitializeComponent()
        diagram.DefaultShape = Shapes.Rectangle

    End Sub

    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Setup()
    End Sub

    Private Sub Setup()

        ' The first tick comes at once and the rest every 2000 ms. Ticks do nothing until go is
        ' clicked, because stopped starts as True.
        timer = New System.Threading.Timer(AddressOf TimerCheck, Nothing, 0, 2000)
        url.Text = "www.silverlight.net"

    End Sub

    Private Sub go_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        stopped = Not stopped
        go.Content = IIf(stopped, "go", "stop")

    End Sub

    Private Sub TimerCheck(ByVal obj As Object)

        If stopped Then
            Return
        End If

        If url.Dispatcher.CheckAccess() Then

            If Not Me.domainToItem.ContainsKey(url.Text) Then 'do not crawl visited sites
                domainsToVisit.Add(Me.url.Text)
            End If

            Me.Index()
        Else
            ' Timer callbacks run on a pool thread, so the tick is posted to the dispatcher.
            ' There, TimerCheck passes CheckAccess and touches the controls.
            url.Dispatcher.BeginInvoke(New Action(AddressOf Me.TimerCheckOnUIThread))
        End If

    End Sub

    Private Sub TimerCheckOnUIThread()

        Me.TimerCheck(Nothing)

    End Sub

    Public Sub Index()

        'already working or nothing to process
        If referer IsNot Nothing Then
            Return
        End If

        If domainsToVisit.Count = 0 Then
            Return
        End If

        ' dequeue domain to visit
        Dim site As String = domainsToVisit.Item(0)
        domainsToVisit.RemoveAt(0)

        Dim url As String = IIf(site.StartsWith("http://"), site, "http://" + site)

        'referer node
        referer = Me.EnsureSite(site)
        referer.Brush = Brushes.Red

        ' http request
        wc = New WebClient()
        Dim enc As String = HttpUtility.UrlEncode(url)
        ' The address is encoded so it travels as one query value. It is resolved against the
        ' hosting page, so GetLinks.aspx is requested beside that page.
        Dim uri As New Uri(HtmlPage.Document.DocumentUri, "GetLinks.aspx?url=" + enc)
        wc.DownloadStringAsync(uri)
        status.Text = "Requesting " + site + "..."

    End Sub

    Protected Sub DownloadCompleted(ByVal s As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs) Handles wc.DownloadStringCompleted

        If e.Error IsNot Nothing Then
            referer.ClearValue(DiagramItem.BrushProperty)
            referer = Nothing
        End If
        Parse(e.Result)

    End Sub

    Public Sub Parse(ByVal links As String)

        ' The text is split on LF only, so each line may keep a trailing CR. A line that is only a
        ' CR ends parsing.
        For Each link As String In links.Split(ControlChars.Lf)

            If link.Length = 0 Then
                Continue For 'skip empty lines
            End If

            If link.Contains("<") Then ' markup from the template: no more links
                Exit For
            End If

            If link.Equals(vbCr) Then
                Exit For
            End If

            If domainToItem.ContainsKey(link) Then
                Continue For ' skip visited links
            End If

            domainsToVisit.Add(link) 'enqueue on so we visit them later

            'branch from refer to branch
            Dim branch As ShapeNode = EnsureSite(link)
            diagram.Factory.CreateDiagramLink(referer, branch)
            status.Text = "Running layout"

            ' rearrange
            Dim lt As New SpringLayout()
            lt.EnableClusters = True
            lt.IterationCount = 300
            lt.Arrange(diagram)

            status.Text = "Idle"

        Next 'for each try next link

        ' Grows the diagram to enclose all nodes, with a margin of 10.
        diagram.ResizeToFitItems(10)


        'end execution for this referer
        referer.ClearValue(DiagramItem.BrushProperty)
        referer = Nothing

    End Sub

    Public Function EnsureSite(ByVal site As String) As ShapeNode
        Dim created As ShapeNode = Nothing
        If Not domainToItem.TryGetValue(site, created) Then
            ' A new node starts at 10,10 with size 40 by 40 and is then sized to its text. The
            ' later layout moves it into place.
            created = diagram.Factory.CreateShapeNode(10, 10, 40, 40)
            created.Text = site
            created.ResizeToFitText()
            domainToItem(site) = created
        End If

        Return created
    End Function

End Class
