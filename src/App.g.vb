' The part of App that Silverlight's build generates from App.xaml, written by hand.
Partial Public Class App
    Private _contentLoaded As Boolean

    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
    End Sub
End Class
