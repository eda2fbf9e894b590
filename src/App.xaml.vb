' Shows MainPage as the root visual at startup. When no debugger is attached, unhandled exceptions
' are marked handled and then reported to the hosting web page as a JavaScript error. The report
' runs later on the dispatcher, not inside the exception handler.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Browser

Partial Public Class App
    Inherits Application

    Public Sub New()

        Me.InitializeComponent()

    End Sub

    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs) Handles Me.Startup

        Me.RootVisual = New MainPage()

    End Sub

    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs) Handles Me.Exit

    End Sub


    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        If (Not System.Diagnostics.Debugger.IsAttached) Then

            e.Handled = True
            Deployment.Current.Dispatcher.BeginInvoke(New Action(Of ApplicationUnhandledExceptionEventArgs)(AddressOf ReportErrorToDOM), e)

        End If
    End Sub

    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)
        Try
            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
            ' Double quotes become apostrophes and CRLF becomes a literal \n so that the text fits
            ' inside the double-quoted JavaScript string built below. Any failure while reporting
            ' is swallowed.
            errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCrLf, "\n")

            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight Application " + errorMsg + """);")

        Catch
        End Try
    End Sub

End Class
