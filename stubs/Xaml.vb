' Stand-in for the Windows XAML framework (Windows.UI.Xaml and its namespaces, Windows.UI,
' Windows.UI.Popups, Windows.ApplicationModel.Activation): no renderer or sound device. Typed lines
' on standard input are the user's clicks; each change of what the page shows is printed as a line.
Namespace Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs
        Public Property Arguments As String
    End Class
End Namespace

Namespace Windows.UI
    Public NotInheritable Class Colors
        Public Shared ReadOnly Red As Drawing.Color = Drawing.Color.Red
        Public Shared ReadOnly Blue As Drawing.Color = Drawing.Color.Blue
        Public Shared ReadOnly Green As Drawing.Color = Drawing.Color.Green
        Public Shared ReadOnly White As Drawing.Color = Drawing.Color.White
        Public Shared ReadOnly Yellow As Drawing.Color = Drawing.Color.Yellow
        Public Shared ReadOnly Salmon As Drawing.Color = Drawing.Color.Salmon
        Public Shared ReadOnly Pink As Drawing.Color = Drawing.Color.Pink
    End Class
End Namespace

Namespace Windows.UI.Popups
    Public Class MessageDialog
        Private ReadOnly content As String

        Public Sub New(content As String)
            Me.content = content
        End Sub

        ''' <summary>
        ''' Prints and completes at once, whereas the Windows Runtime dialog's operation completes
        ''' only when the user dismisses it.
        ''' </summary>
        Public Function ShowAsync() As Task
            Console.WriteLine("MessageDialog " & content)
            Return Task.CompletedTask
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
    End Class

    Public Class Application
        Public Shared Sub Start(callback As Func(Of Object, Application))
            Window.Current = New Window()
            callback(Nothing).OnLaunched(New ApplicationModel.Activation.LaunchActivatedEventArgs())
            Dim line = Console.ReadLine()
            Do While line IsNot Nothing
                Dim element As FrameworkElement = Nothing
                If TryCast(CType(Window.Current.Content, Controls.Frame)?.Content, Controls.Page)?.Names.TryGetValue(line.Trim(), element) Then element.Tap()
                line = Console.ReadLine()
            Loop
        End Sub

        Protected Overridable Sub OnLaunched(args As ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub

        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
            Dim xaml = XDocument.Load(Storage.StorageFile.GetFileFromApplicationUriAsync(resourceLocator).Result.Location)
            For Each node In xaml.Descendants().Where(Function(n) n.Attribute(x + "Name") IsNot Nothing)
                Dim ns = node.Name.NamespaceName
                Dim element As FrameworkElement = Activator.CreateInstance(GetType(Application).Assembly.GetType(
                    If(ns.StartsWith("using:"), ns.Substring(6), "Windows.UI.Xaml.Controls") & "." & node.Name.LocalName))
                element.Name = node.Attribute(x + "Name").Value
                ' Only plain attributes that name a property of the element are set, through
                ' Convert.ChangeType; others are skipped silently, while the real XAML parser
                ' rejects unknown members.
                For Each attribute In node.Attributes().Where(Function(a) a.Name.Namespace = XNamespace.None)
                    Dim p = element.GetType().GetProperty(attribute.Name.LocalName)
                    p?.SetValue(element, Convert.ChangeType(attribute.Value, p.PropertyType))
                Next
                CType(component, Controls.Page).Names(element.Name) = element
                component.GetType().GetProperty(element.Name, BindingFlags.Instance Or BindingFlags.NonPublic)?.SetValue(component, element)
            Next
        End Sub
    End Class

    Public Class Window
        Public Shared Property Current As Window
        Public Property Content As Object

        Public Sub Activate()
        End Sub
    End Class

    Public Class FrameworkElement
        Private _visibility As Visibility
        Public Property Name As String

        Public Property Visibility As Visibility
            Get
                Return _visibility
            End Get
            Set(value As Visibility)
                _visibility = value
                Show("Visibility", value)
            End Set
        End Property

        Protected Sub Show(what As String, value As Object)
            Console.WriteLine($"{Name} {what} {value}")
        End Sub

        Friend Overridable Sub Tap()
        End Sub
    End Class

    Public Class DispatcherTimer
        Private timer As Threading.Timer
        Public Property Interval As TimeSpan
        Public Event Tick(sender As Object, e As Object)

        Public Sub Start()
            Dim current As Threading.Timer = Nothing
            ' Tick runs on thread-pool threads, unlike the real DispatcherTimer, which raises it
            ' on the UI thread.
            current = New Threading.Timer(Sub() If timer Is current Then RaiseEvent Tick(Me, Nothing), Nothing, Interval, Interval)
            timer = current
        End Sub

        Public Sub [Stop]()
            timer?.Dispose()
            timer = Nothing
        End Sub
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media
    Public Class Brush
    End Class

    Public Class SolidColorBrush
        Inherits Brush
        Public ReadOnly Property Color As Drawing.Color

        Public Sub New(color As Drawing.Color)
            Me.Color = color
        End Sub

        ''' <summary>
        ''' Gives the colour's name, whereas the real brush's ToString gives its type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Color.Name
        End Function
    End Class

    Public Class ImageSource
    End Class
End Namespace

Namespace Windows.UI.Xaml.Media.Imaging
    Public Class BitmapImage
        Inherits ImageSource
        Private ReadOnly uriSource As Uri

        Public Sub New(uriSource As Uri)
            Me.uriSource = uriSource
        End Sub

        Public Overrides Function ToString() As String
            Return uriSource.ToString()
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Page
        Friend ReadOnly Names As New Dictionary(Of String, FrameworkElement)

        Public Function FindName(name As String) As Object
            Return Names.GetValueOrDefault(name)
        End Function

        Protected Friend Overridable Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        End Sub

        Protected Friend Overridable Sub OnNavigatedFrom(e As Navigation.NavigationEventArgs)
        End Sub
    End Class

    Public Class Frame
        Public Property Content As Object

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            Dim e As New Navigation.NavigationEventArgs()
            TryCast(Content, Page)?.OnNavigatedFrom(e)
            ' The parameter is dropped and the result is always True, whereas the real Frame
            ' passes the parameter to the new page in its NavigationEventArgs.
            Content = Activator.CreateInstance(sourcePageType)
            CType(Content, Page).OnNavigatedTo(e)
            Return True
        End Function
    End Class

    Public Class AppBar
        Inherits FrameworkElement
    End Class

    Public Class ComboBox
        Inherits FrameworkElement
    End Class

    Public Class RadioButton
        Inherits FrameworkElement
        Public Event Checked(sender As Object, e As RoutedEventArgs)

        ''' <summary>
        ''' Checked is raised on every tap, even for a button already selected; the real RadioButton
        ''' raises it only when the button becomes checked.
        ''' </summary>
        Friend Overrides Sub Tap()
            RaiseEvent Checked(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class AppBarButton
        Inherits FrameworkElement
        Public Event Click(sender As Object, e As RoutedEventArgs)

        Friend Overrides Sub Tap()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class Image
        Inherits FrameworkElement
        Private _source As Media.ImageSource

        Public Property Source As Media.ImageSource
            Get
                Return _source
            End Get
            Set(value As Media.ImageSource)
                _source = value
                Show("Source", value)
            End Set
        End Property
    End Class

    Public Class MediaElement
        Inherits FrameworkElement
        Private source As Storage.Streams.IRandomAccessStream, mimeType As String

        Public Sub SetSource(stream As Storage.Streams.IRandomAccessStream, mimeType As String)
            source = stream
            Me.mimeType = mimeType
        End Sub

        Public Sub Play()
            Show("Play", $"{mimeType} {source.Size} bytes")
        End Sub
    End Class
End Namespace
