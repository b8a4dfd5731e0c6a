' What the XAML compiler generates for App.xaml: InitializeComponent and the start of the app.
Partial Class App
    Private Sub InitializeComponent()
        LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub

    Shared Sub Main()
        Start(Function() New App())
    End Sub
End Class
