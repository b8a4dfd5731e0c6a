' Shows a map with a custom pin at a fixed coordinate, and lets buttons change the view of that
' same map. The Loaded handler sets the center, the pin and the zoom. One button moves to a 3D
' aerial scene around the pin's coordinate, one opens a Streetside panorama at a different fixed
' coordinate, and one sets the style back to Road. The 3D and Streetside handlers first check
' device support and do nothing when it is missing.
Imports Microsoft.ApplicationInsights
Imports Microsoft.ApplicationInsights.DataContracts
Imports Microsoft.ApplicationInsights.Extensibility
Imports Microsoft.ApplicationInsights.Extensibility.Windows
Imports Microsoft.ApplicationInsights.Channel
Imports Microsoft.ApplicationInsights.Extensibility.Implementation
#If NETFX_CORE Then
Imports Windows.ApplicationModel.Core
Imports Windows.UI.Xaml.Navigation
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls.Maps
Imports Windows.Devices.Geolocation
#End If

Public NotInheritable Class MainPage
    Inherits Page

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub myMap_Loaded(sender As Object, e As RoutedEventArgs) Handles myMap.Loaded
        ' The ms-appx scheme points to a file packaged with the app; the reference is later
        ' assigned as the pin image.
        Dim streamReference As Windows.Storage.Streams.RandomAccessStreamReference = Windows.Storage.Streams.RandomAccessStreamReference.CreateFromUri(New Uri("ms-appx:///Image/mappin.png"))

        Dim Position As New BasicGeoposition()
        Position.Latitude = 33.854034
        Position.Longitude = 132.7798
        ' The center is set first because the icon's location is copied from it below.
        myMap.Center = New Geopoint(Position)

        Dim myIcon As New MapIcon()
        myIcon.Location = myMap.Center
        ' The anchor (0.5, 1.0) is the bottom-center of the image, so the tip of the pin sits on
        ' the coordinate.
        myIcon.NormalizedAnchorPoint = New Windows.Foundation.Point(0.5, 1.0)
        myIcon.Title = "私の位置"
        myIcon.Image = streamReference
        myIcon.ZIndex = 0
        myMap.MapElements.Add(myIcon)
        ' At zoom 17 the view is close to street level.
        myMap.ZoomLevel = 17
    End Sub

    Private Async Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        If myMap.Is3DSupported Then
            myMap.Style = MapStyle.Aerial3DWithRoads
            Dim cameraPosition As New BasicGeoposition()

            cameraPosition.Latitude = 33.854034
            cameraPosition.Longitude = 132.7798
            ' The arguments are a radius of 400 meters around the point, a heading of 135 degrees
            ' (southeast), and a pitch of 60 degrees.
            Dim myscene3D = MapScene.CreateFromLocationAndRadius(New Geopoint(cameraPosition),
                                                                 400, 135, 60)
            Await myMap.TrySetSceneAsync(myscene3D)
        End If
    End Sub

    Private Async Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        If (myMap.IsStreetsideSupported) Then
            Dim streetPosition = New BasicGeoposition()
            streetPosition.Latitude = 40.782001
            streetPosition.Longitude = -73.831703
            ' FindNearbyAsync returns Nothing when no panorama is near the point, which is why the
            ' result is checked before use.
            Dim panorama = Await StreetsidePanorama.FindNearbyAsync(New Geopoint(streetPosition))
            If (panorama IsNot Nothing) Then
                ' Setting CustomExperience switches the map control into the Streetside view.
                myMap.CustomExperience = New StreetsideExperience(panorama)
            End If
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click
        ' Replaces any earlier style, such as the 3D aerial style set by Button1.
        myMap.Style = MapStyle.Road
    End Sub

End Class
