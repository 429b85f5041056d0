' Stand-in for WinRTXamlToolkit.Controls: the two toolkit controls on the page, with no renderer, so
' no animation; the countdown counts for real.
Namespace WinRTXamlToolkit.Controls
    Public Class CascadingTextBlock
        Inherits Windows.UI.Xaml.FrameworkElement
        Private _text As String, _foreground As Windows.UI.Xaml.Media.Brush
        Public Property AnimateOnLoaded As Boolean

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Show("Text", value)
            End Set
        End Property

        Public Property Foreground As Windows.UI.Xaml.Media.Brush
            Get
                Return _foreground
            End Get
            Set(value As Windows.UI.Xaml.Media.Brush)
                _foreground = value
                Show("Foreground", value)
            End Set
        End Property

        Public Function BeginCascadingTransitionAsync() As Task
            Return Task.CompletedTask
        End Function
    End Class

    Public Class CountdownControl
        Inherits Windows.UI.Xaml.FrameworkElement
        Private _seconds As Integer, timer As Threading.Timer
        Public Event CountdownComplete(sender As Object, e As Windows.UI.Xaml.RoutedEventArgs)

        Public Property Seconds As Integer
            Get
                Return _seconds
            End Get
            Set(value As Integer)
                _seconds = value
                Show("Seconds", value)
                If value > 0 AndAlso timer Is Nothing Then timer = New Threading.Timer(AddressOf Count, Nothing, 1000, 1000)
            End Set
        End Property

        Private Sub Count(state As Object)
            Seconds -= 1
            If Seconds > 0 Then Return
            timer.Dispose()
            timer = Nothing
            ' Raised on a thread-pool timer thread, not the UI thread on which the toolkit control
            ' raises its events.
            RaiseEvent CountdownComplete(Me, New Windows.UI.Xaml.RoutedEventArgs())
        End Sub
    End Class
End Namespace
