' Stand-in for the Silverlight runtime (the browser plug-in): the members the application uses, and
' Start, OnClick and Run, through which the host starts the application, clicks and runs it.
Namespace System.Windows
    Public Class Application
        Public Shared Property Current As Application
        Public Property RootVisual As UIElement
        Public Event Startup(sender As Object, e As StartupEventArgs)
        Public Event [Exit] As EventHandler
        Public Event UnhandledException As EventHandler(Of ApplicationUnhandledExceptionEventArgs)

        Public Sub New()
            Current = Me
        End Sub

        Public Sub Start()
            RaiseEvent Startup(Me, New StartupEventArgs())
            CType(RootVisual, Controls.UserControl).RaiseLoaded()
        End Sub

        Friend Sub Report(ex As Exception)
            Dim e As New ApplicationUnhandledExceptionEventArgs With {.ExceptionObject = ex}
            RaiseEvent UnhandledException(Me, e)
            ' When no handler sets Handled, the exception is rethrown out of Run to its caller,
            ' whereas Silverlight hands it to the plug-in, which reports it to the hosting page.
            If Not e.Handled Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex).Throw()
        End Sub
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public Property ExceptionObject As Exception
        Public Property Handled As Boolean
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher
    End Class

    Public Class DependencyObject
        Friend ReadOnly Values As New Dictionary(Of Object, Object)
        Public ReadOnly Property Dispatcher As Threading.Dispatcher = Deployment.Current.Dispatcher

        Public Sub ClearValue(p As Object)
            Values.Remove(p)
        End Sub
    End Class

    Public Class UIElement
        Inherits DependencyObject
    End Class
End Namespace

Namespace System.Windows.Controls
    Public Class UserControl
        Inherits UIElement
        Public Event Loaded(sender As Object, e As RoutedEventArgs)

        Friend Sub RaiseLoaded()
            RaiseEvent Loaded(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class Grid
        Inherits UIElement
    End Class

    Public Class TextBox
        Inherits UIElement
        Public Property Text As String
    End Class

    Public Class TextBlock
        Inherits UIElement
        Public Property Text As String
    End Class

    Public Class Button
        Inherits UIElement
        Public Property Content As Object
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Public Sub OnClick()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class
End Namespace

Namespace System.Windows.Media
    Public Class Brush
    End Class
End Namespace

Namespace System.Windows.Threading
    ' Run makes its caller the UI thread, and runs what is queued until the time is up.
    Public Class Dispatcher
        Inherits SynchronizationContext
        Private ReadOnly queue As New Collections.Concurrent.BlockingCollection(Of Object())
        Private uiThread As Thread

        Public Function CheckAccess() As Boolean
            Return uiThread Is Thread.CurrentThread
        End Function

        ''' <summary>
        ''' Silverlight's BeginInvoke returns a DispatcherOperation; this one returns nothing.
        ''' </summary>
        Public Sub BeginInvoke(d As [Delegate], ParamArray args As Object())
            queue.Add({d, args})
        End Sub

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            BeginInvoke(d, state)
        End Sub

        Public Sub Run(time As TimeSpan)
            uiThread = Thread.CurrentThread
            SetSynchronizationContext(Me)
            Dim until As DateTime = DateTime.Now + time
            Dim work As Object() = Nothing
            While queue.TryTake(work, Math.Max(0, CInt((until - DateTime.Now).TotalMilliseconds)))
                Try
                    CType(work(0), [Delegate]).DynamicInvoke(CType(work(1), Object()))
                Catch ex As Reflection.TargetInvocationException
                    Application.Current.Report(ex.InnerException)
                End Try
            End While
        End Sub
    End Class
End Namespace

Namespace System.Windows.Browser
    Public Class HtmlPage
        Public Shared ReadOnly Property Document As New HtmlDocument
        Public Shared ReadOnly Property Window As New HtmlWindow
    End Class

    Public Class HtmlDocument
        ' The page that holds the plug-in: the host sets it.
        Public Property DocumentUri As Uri
    End Class

    Public Class HtmlWindow
        ' The page's console is standard error.
        Public Sub Eval(code As String)
            ' Silverlight runs the code as script in the page; this stub only writes it out.
            Console.Error.WriteLine(code)
        End Sub
    End Class

    Public Class HttpUtility
        Public Shared Function UrlEncode(s As String) As String
            Return Uri.EscapeDataString(s)
        End Function
    End Class
End Namespace
