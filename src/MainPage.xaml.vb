' Shows the current time in a cascading text block, speaks it aloud and swaps a random picture
' every five seconds, with the text colour chosen by radio buttons. On navigation the page reads a
' packaged settings file for the text's visibility, then restores the saved colour from
' XML/myColor.xml in the Pictures library before starting the timer. The save button writes the
' chosen colour name back to that file, and the load step matches the same names. Each tick and
' the first load follow the same order: set the text, build readingText, speak it, then animate.
Imports Windows.Storage.Pickers
Imports Windows.Storage
Imports System.IO
Imports Windows.UI.Popups
Imports System.Xml.Linq
Imports Windows.Storage.Streams
Imports Windows.UI
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation
Imports Windows.Media

Public NotInheritable Class MainPage
    Inherits Page
    ''' <summary>
    ''' Holds the colour name written by the save button; the strings here must match the Select
    ''' Case labels in OnNavigatedTo, or a saved colour is not restored.
    ''' </summary>
    Private myColorInfo As String
    Private myTimer As New DispatcherTimer
    Private myFont As String
    Private readingText As String

    Private Rnd As Random

    Protected Overrides Sub OnNavigatedFrom(e As Navigation.NavigationEventArgs)
        myTimer.Stop()
        MyBase.OnNavigatedFrom(e)

    End Sub

    ''' <summary>
    ''' Each colour handler sets the brush at once and records its name for saving; until one fires,
    ''' myColorInfo stays Nothing and is saved as an empty Color element.
    ''' </summary>
    Private Sub redRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles redRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Red)
        myColorInfo = "Red"
    End Sub

    Private Sub blueRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles blueRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Blue)
        myColorInfo = "Blue"
    End Sub

    Private Sub greenRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles greenRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Green)
        myColorInfo = "Green"
    End Sub

    Private Sub whiteRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles whiteRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.White)
        myColorInfo = "White"
    End Sub

    ''' <summary>
    ''' The gold button paints and stores "Yellow", so after a reload it is restored through the
    ''' "Yellow" case.
    ''' </summary>
    Private Sub goldRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles goldRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Yellow)
        myColorInfo = "Yellow"
    End Sub

    ''' <summary>
    ''' Swaps the countdown for the image when the countdown ends.
    ''' </summary>
    Private Sub CountdownControl1_CountdownComplete(sender As Object, e As RoutedEventArgs) Handles CountdownControl1.CountdownComplete
        taltetixImage.Visibility = Windows.UI.Xaml.Visibility.Visible
        CountdownControl1.Visibility = Windows.UI.Xaml.Visibility.Collapsed
    End Sub

    Private Sub salmonRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles salmonRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Salmon)
        myColorInfo = "Salmon"
    End Sub

    Private Sub pinkRadioButton_Checked(sender As Object, e As RoutedEventArgs) Handles pinkRadioButton.Checked
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Pink)
        myColorInfo = "Pink"
    End Sub

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' A new image is chosen on every tick; Next(4) returns 0 to 3, so each of the four cases is
    ''' reachable.
    ''' </summary>
    Private Async Sub myTimer_Tick(sender As Object, e As Object)
        Rnd = New Random()
        Select Case Rnd.Next(4)
            Case 0
                taltetixImage.Source = New BitmapImage(New Uri("ms-appx:///Image/taltetix1.png", UriKind.Absolute))
            Case 1
                taltetixImage.Source = New BitmapImage(New Uri("ms-appx:///Image/taltetix2.png", UriKind.Absolute))
            Case 2
                taltetixImage.Source = New BitmapImage(New Uri("ms-appx:///Image/taltetix3.png", UriKind.Absolute))
            Case 3
                taltetixImage.Source = New BitmapImage(New Uri("ms-appx:///Image/taltetix4.png", UriKind.Absolute))
        End Select
        CascadingTextBlock1.Text = DateTime.Now.ToString()
        ' Built before taltetixVoice, which reads this field; a time of 9:05:03 on 1 March 2024
        ' gives "2024年03月01日09時05分03秒です。".
        readingText = DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & "です。"
        Await taltetixVoice()
        CascadingTextBlock1.AnimateOnLoaded = True
        Await CascadingTextBlock1.BeginCascadingTransitionAsync()
    End Sub

    Protected Overrides Async Sub OnNavigatedTo(e As NavigationEventArgs)


        Dim xmlFile = Await StorageFile.GetFileFromApplicationUriAsync(New Uri("ms-appx:///Xml/Color.xml"))

        Dim xml As XDocument
        Using reader As New StreamReader(Await xmlFile.OpenStreamForReadAsync())
            xml = XDocument.Load(reader)
        End Using

        ' Takes the Visibility text under each Settings element; the packaged file needs at least
        ' one Settings element, because myValues(0) is read next.
        Dim myValues = (From setting In xml.Descendants("Settings") Select info = setting.Descendants("Visibility").Value).ToList()

        myTimer.Stop()

        Dim myVisibility As String = myValues(0)

        ' Only the exact value "Hidden" hides the text; any other value, including empty, shows
        ' it.
        If myVisibility = "Hidden" Then
            CascadingTextBlock1.Visibility = Windows.UI.Xaml.Visibility.Collapsed
        Else
            CascadingTextBlock1.Visibility = Windows.UI.Xaml.Visibility.Visible
        End If

        '設定をファイルに保存しておき、アプリの起動時にファイルから読み込む

        Dim ColorSettings As StorageFile

        Dim Colordata As IRandomAccessStream

        '	ファイルの作成と読み込み
        Dim myFolder As StorageFolder = KnownFolders.PicturesLibrary
        Dim myNewFolder As StorageFolder = Await myFolder.CreateFolderAsync("XML", CreationCollisionOption.OpenIfExists)

        ' OpenIfExists creates an empty file on first run, so the Size check below skips parsing
        ' and the default colour stays.
        ColorSettings = Await myNewFolder.CreateFileAsync _
        ("myColor.xml", Windows.Storage.CreationCollisionOption.OpenIfExists)

        Colordata = Await ColorSettings.OpenAsync(FileAccessMode.Read)

        '		Xdocumentオブジェクト生成　ここは加算の必要なし
        Dim myXml As XDocument = Nothing

        Using (Colordata)

            If Colordata.Size > 0 Then
                myXml = XDocument.Load(Colordata.AsStreamForRead)
            End If

        End Using

        '		色をセットする
        CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.White)

        If myXml IsNot Nothing Then
            ' The saved root element is ColorInfo, and its Value joins the text of the Color and
            ' Font children: Color "Red" with an empty Font reads "Red", but any Font text gives a
            ' string that matches no case, so the colour stays white.
            Dim myValues2 = (From setting In myXml.Descendants("ColorInfo") Select info = setting.Value).ToList()

            Select Case myValues2(0)
                Case "Red"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Red)

                Case "Blue"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Blue)

                Case "Green"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Green)

                Case "White"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.White)

                Case "Yellow"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Yellow)

                Case "Salmon"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Salmon)

                Case "Pink"
                    CascadingTextBlock1.Foreground = New SolidColorBrush(Colors.Pink)

            End Select
        End If

        ' The tick repeats the time display and speech every five seconds after this first pass.
        myTimer.Interval = New TimeSpan(0, 0, 5)
        AddHandler myTimer.Tick, AddressOf myTimer_Tick
        myTimer.Start()

        CascadingTextBlock1.Text = DateTime.Now.ToString()
        readingText = DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & "です。"
        Await taltetixVoice()
        CascadingTextBlock1.AnimateOnLoaded = True
        Await CascadingTextBlock1.BeginCascadingTransitionAsync()

    End Sub

    Private Async Sub saveButton_Click(sender As Object, e As RoutedEventArgs) Handles saveButton.Click
        '	色、フォントを保存する

        Dim currentSetting = New XElement("ColorInfo")

        currentSetting.Add(New XElement("Color", myColorInfo))

        currentSetting.Add(New XElement("Font", myFont))

        '	この処理の必要性わからず
        Dim myFile As XElement = XElement.Parse(currentSetting.ToString())

        Dim myText As String = myFile.ToString()

        Dim myFolder As StorageFolder = KnownFolders.PicturesLibrary
        Dim myNewFolder As StorageFolder = Await myFolder.CreateFolderAsync("XML", CreationCollisionOption.OpenIfExists)

        ' ReplaceExisting replaces any earlier file, so no old content remains past the new
        ' shorter text.
        Dim ColorSettings As StorageFile = Await myNewFolder.CreateFileAsync _
        ("myColor.xml", Windows.Storage.CreationCollisionOption.ReplaceExisting)

        Using mr As IRandomAccessStream = Await ColorSettings.OpenAsync(FileAccessMode.ReadWrite)

            Dim writer As New Windows.Storage.Streams.DataWriter(mr)
            writer.UnicodeEncoding = Windows.Storage.Streams.UnicodeEncoding.Utf8
            writer.WriteString(myText)
            ' StoreAsync must finish before the Using block disposes the stream, or the buffered
            ' text is not written.
            Await writer.StoreAsync()

        End Using

        Dim message = New MessageDialog("設定を保存しました。")
        Await message.ShowAsync()
    End Sub

    ''' <summary>
    ''' Speaks readingText, so callers must set that field first; the synthesizer is disposed once
    ''' the stream exists, and the stream is then handed to MediaElement1 with its own content type.
    ''' </summary>
    Private Async Function taltetixVoice() As Task
        Dim speech As New SpeechSynthesis.SpeechSynthesizer()
        Dim stream As SpeechSynthesis.SpeechSynthesisStream = Await speech.SynthesizeTextToStreamAsync(Me.readingText)
        speech.Dispose()
        MediaElement1.SetSource(stream, stream.ContentType)
        MediaElement1.Play()

    End Function

End Class
