''' <summary>Each test starts the app through its entry point, as the program starts, with a fresh HOME.</summary>
Public Class AppTests
    Private ReadOnly output As New StringWriter()

    Public Sub New()
        ' A new HOME gives each test an empty Pictures folder, so a colour saved by one test never
        ' reaches another.
        Environment.SetEnvironmentVariable("HOME", Directory.CreateTempSubdirectory().FullName)
        ' Timer callbacks print from other threads while the test reads the output, hence the
        ' synchronized writer.
        Console.SetOut(TextWriter.Synchronized(output))
    End Sub

    ''' <summary>Starts the app with these lines typed on standard input and returns its page.</summary>
    Private Shared Function Launch(ParamArray typed As String()) As Page
        ' Once the joined lines run out, ReadLine returns Nothing, which ends the input loop so
        ' that Main returns; with no lines, the loop ends at once.
        Console.SetIn(New StringReader(String.Join(vbLf, typed)))
        App.Main()
        Return CType(Window.Current.Content, Frame).Content
    End Function

    Private Shared Function Clock(page As Page) As CascadingTextBlock
        Return page.FindName("CascadingTextBlock1")
    End Function

    Private Shared Function Colour(page As Page) As Drawing.Color
        Return CType(Clock(page).Foreground, SolidColorBrush).Color
    End Function

    <Fact>
    Public Sub LaunchShowsAndSpeaksTheTimeInWhite()
        Dim before = DateTime.Now.AddSeconds(-1)
        ' No element has this name, so the line is read and ignored.
        Dim page = Launch("nothingNamedThis")
        Assert.InRange(DateTime.Parse(Clock(page).Text), before, DateTime.Now)
        Assert.Equal(Colors.White, Colour(page))
        ' The stub MediaElement prints its byte count, which is positive only if espeak-ng
        ' produced audio.
        Dim played = Regex.Match(output.ToString(), "MediaElement1 Play audio/wav (\d+) bytes")
        Assert.True(played.Success AndAlso CLng(played.Groups(1).Value) > 0)
    End Sub

    <Fact>
    Public Sub GoldPaintsAndSavesYellow()
        Assert.Equal(Colors.Yellow, Colour(Launch("goldRadioButton", "saveButton")))
        Dim saved = XElement.Load(Environment.GetEnvironmentVariable("HOME") & "/Pictures/XML/myColor.xml")
        Assert.Equal("Yellow", saved.Element("Color").Value)
        Assert.Contains("MessageDialog 設定を保存しました。", output.ToString())
    End Sub

    <Fact>
    Public Sub NextLaunchRestoresTheSavedColourOrWhiteWhereNoneWasChosen()
        Launch("pinkRadioButton", "saveButton")
        ' The second launch starts Pink from the first save; its own save, with no button chosen,
        ' leaves the third launch White.
        Assert.Equal(Colors.Pink, Colour(Launch("saveButton")))
        Assert.Equal(Colors.White, Colour(Launch()))
    End Sub

    <Fact>
    Public Sub HiddenSettingCollapsesTheClock()
        ' Edits the bundled setting in the output folder; Finally puts it back for the tests that
        ' follow.
        Dim setting = AppContext.BaseDirectory & "Xml/Color.xml", bundled = File.ReadAllText(setting)
        File.WriteAllText(setting, bundled.Replace("Visible", "Hidden"))
        Try
            Assert.Equal(Visibility.Collapsed, Clock(Launch()).Visibility)
        Finally
            File.WriteAllText(setting, bundled)
        End Try
    End Sub

    <Fact>
    Public Sub TickShowsOneOfTheFourImagesAndTheTimeAgain()
        Dim page = Launch(), launched = Clock(page).Text
        Thread.Sleep(6000)
        Dim shown = CType(page.FindName("taltetixImage"), Image).Source.ToString()
        Assert.Matches("^ms-appx:///Image/taltetix[1-4]\.png$", shown)
        Assert.True(File.Exists(AppContext.BaseDirectory & shown.Substring(11)))
        Assert.NotEqual(launched, Clock(page).Text)
    End Sub

    <Fact>
    Public Sub CountdownEndShowsTheImageAndCollapsesTheCountdown()
        Dim page = Launch(), image As Image = page.FindName("taltetixImage")
        ' Collapsing the image first means that seeing it Visible later shows that the countdown's
        ' end made it visible.
        image.Visibility = Visibility.Collapsed
        Thread.Sleep(6000)
        Assert.Equal(Visibility.Collapsed, CType(page.FindName("CountdownControl1"), CountdownControl).Visibility)
        Assert.Equal(Visibility.Visible, image.Visibility)
    End Sub

    <Fact>
    Public Sub LeavingThePageStopsTheTicks()
        Dim page = Launch(), launched = Clock(page).Text
        ' Navigating away calls OnNavigatedFrom on the old page, which stays reachable through
        ' page.
        CType(Window.Current.Content, Frame).Navigate(GetType(Page), Nothing)
        Thread.Sleep(6000)
        ' The Source is still unset because no tick reached the page after it was left.
        Assert.Null(CType(page.FindName("taltetixImage"), Image).Source)
        Assert.Equal(launched, Clock(page).Text)
    End Sub
End Class
