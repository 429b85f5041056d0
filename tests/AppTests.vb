''' <summary>Each test starts the app through its entry point, as the program starts, with a fresh HOME.</summary>
Public Class AppTests
    Private ReadOnly output As New StringWriter()

    Public Sub New()
        Environment.SetEnvironmentVariable("HOME", Directory.CreateTempSubdirectory().FullName)
        Console.SetOut(TextWriter.Synchronized(output))
    End Sub

    ''' <summary>Starts the app with these lines typed on standard input and returns its page.</summary>
    Private Shared Function Launch(ParamArray typed As String()) As Page
        Console.SetIn(New StringReader(String.Join(vbLf, typed)))
        App.Main()
        Return CType(Window.Current.Content, Frame).Content
    End Function

    <Fact>
    Public Sub LaunchShowsAndSpeaksTheTimeInWhite()
        Dim before = DateTime.Now.AddSeconds(-1)
        Dim clock As CascadingTextBlock = Launch("nothingNamedThis").FindName("CascadingTextBlock1")
        Assert.InRange(DateTime.Parse(clock.Text), before, DateTime.Now)
        Assert.Equal(Colors.White, CType(clock.Foreground, SolidColorBrush).Color)
        Dim played = Regex.Match(output.ToString(), "MediaElement1 Play audio/wav (\d+) bytes")
        Assert.True(played.Success AndAlso CLng(played.Groups(1).Value) > 0)
    End Sub
End Class
