' The part of MainPage that Silverlight's build generates from MainPage.xaml, written by hand: the
' named elements, and the events the XAML joins.
Partial Public Class MainPage
    Friend WithEvents LayoutRoot As Grid
    Friend WithEvents url As TextBox
    Friend WithEvents go As Button
    Friend WithEvents diagram As MindFusion.Diagramming.Diagram
    Friend WithEvents status As TextBlock
    Private _contentLoaded As Boolean

    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        LayoutRoot = New Grid()
        url = New TextBox()
        go = New Button With {.Content = "go"}
        diagram = New MindFusion.Diagramming.Diagram()
        status = New TextBlock With {.Text = "Idle"}
        AddHandler Loaded, AddressOf UserControl_Loaded
        AddHandler go.Click, AddressOf go_Click
    End Sub
End Class
