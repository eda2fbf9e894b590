' GetLinks.aspx?url=ADDRESS: the sites that the page at ADDRESS links to, one a line, each the host
' (and port) of an absolute http:// or https:// link.
Public Class GetLinks
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim page As String = New WebClient().DownloadString(Request.QueryString("url"))
        For Each link As Match In Regex.Matches(page, "href=[""']?https?://([^/""'?#>\s]+)", RegexOptions.IgnoreCase)
            Response.Write(link.Groups(1).Value + vbLf)
        Next
    End Sub
End Class
