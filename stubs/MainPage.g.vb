' Stand-in for the part that the XAML compiler generates from MainPage.xaml on Windows: a field for
' each x:Name, and InitializeComponent, which loads the XAML into them.
Partial Class MainPage
    Friend WithEvents AppBar1 As AppBar
    Friend WithEvents redRadioButton As RadioButton
    Friend WithEvents blueRadioButton As RadioButton
    Friend WithEvents greenRadioButton As RadioButton
    Friend WithEvents whiteRadioButton As RadioButton
    Friend WithEvents goldRadioButton As RadioButton
    Friend WithEvents salmonRadioButton As RadioButton
    Friend WithEvents pinkRadioButton As RadioButton
    Friend WithEvents fontComboBox As ComboBox
    Friend WithEvents saveButton As AppBarButton
    Friend WithEvents taltetixImage As Image
    Friend WithEvents CascadingTextBlock1 As CascadingTextBlock
    Friend WithEvents CountdownControl1 As CountdownControl
    Friend WithEvents MediaElement1 As MediaElement

    Public Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class
