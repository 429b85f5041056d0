''' <summary>The start: launches the app and opens MainPage in the window's frame.</summary>
Public Class App
    Inherits Application

    Shared Sub Main()
        Application.Start(Function(p) New App())
    End Sub

    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Dim rootFrame As New Frame()
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage), e.Arguments)
        Window.Current.Activate()
    End Sub
End Class
