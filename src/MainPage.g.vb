' What the XAML compiler generates for MainPage.xaml: a field for each x:Name'd element, set by
' InitializeComponent.
Partial Class MainPage
    Friend WithEvents myMap As Windows.UI.Xaml.Controls.Maps.MapControl
    Friend WithEvents Button1, Button2, Button3 As Windows.UI.Xaml.Controls.Button

    Private Sub InitializeComponent()
        Windows.UI.Xaml.Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class
