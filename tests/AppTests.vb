Imports System.IO
Imports Xunit

' Each test starts the app as its users do, types lines and reads what it prints.
Public Class AppTests
    ''' <summary>
    ''' Starts the built app in the given folder, or the test output folder by default, and writes
    ''' all the input. It then closes standard input, so the app's read loop sees the end of input
    ''' and suspends. Output is read until the app closes it, and error text is appended after
    ''' standard output.
    ''' </summary>
    Private Shared Function Run(input As String, Optional folder As String = Nothing) As String
        Dim app = Process.Start(New ProcessStartInfo("dotnet", "UniversalApp6.dll") With {
            .WorkingDirectory = If(folder, AppContext.BaseDirectory), .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        app.StandardInput.Write(input)
        app.StandardInput.Close()
        Return app.StandardOutput.ReadToEnd() & app.StandardError.ReadToEnd()
    End Function

    <Fact>
    Sub StartShowsTheMapWithItsPin()
        Dim shown = Run("")
        Assert.Contains("Telemetry started (nothing sent): Metadata, Session", shown)
        Assert.Contains("myMap: {Center={Position={Latitude=33.854034, Longitude=132.7798}}, ZoomLevel=17", shown)
        Assert.Contains("[{Title=私の位置, Location={Position={Latitude=33.854034, Longitude=132.7798}}, NormalizedAnchorPoint={X=0.5, Y=1}, Image={Uri=ms-appx:///Image/mappin.png}, ZIndex=0}]", shown)
    End Sub

    <Fact>
    Sub ThreeDSetsTheAerialStyleAndScene()
        Assert.Contains("Style=Aerial3DWithRoads, Scene={Location={Position={Latitude=33.854034, Longitude=132.7798}}, Radius=400, Heading=135, Pitch=60}", Run("3D" & vbLf))
    End Sub

    <Fact>
    Sub StreetsideShowsThePanoramaFoundNearby()
        Assert.Contains("CustomExperience={Panorama={Location={Position={Latitude=40.782001, Longitude=-73.831703}}}}", Run("Streetside" & vbLf))
    End Sub

    <Fact>
    Sub RoadSetsTheRoadStyle()
        Assert.Contains("Style=Road, Scene={", Run("3D" & vbLf & "Road" & vbLf))
    End Sub

    <Fact>
    Sub SecondLaunchKeepsThePageAndItsState()
        Dim shown = Run("3D" & vbLf & "launch" & vbLf & "x" & vbLf)
        ' Only the text after the last myMap line is checked, so the 3D style must survive the
        ' second launch; x matches no button's content.
        Assert.Contains("Style=Aerial3DWithRoads", shown.Split("myMap:").Last())
        Assert.Contains("No button x", shown)
    End Sub

    <Fact>
    Sub EndOfInputSuspendsTheApp()
        ' With empty input the read loop ends at once and Run raises Suspending.
        Assert.EndsWith("Suspended" & vbLf, Run(""))
    End Sub

    <Fact>
    Sub MissingPageFailsTheNavigation()
        ' MainPage.xaml is left out of the copied files, so loading it throws while the page is
        ' made, and Frame.Navigate raises NavigationFailed instead.
        Dim folder = Directory.CreateTempSubdirectory().FullName
        For Each name In {"UniversalApp6.dll", "UniversalApp6.runtimeconfig.json", "Stubs.dll", "App.xaml"}
            File.Copy(AppContext.BaseDirectory & name, Path.Combine(folder, name))
        Next
        Assert.Contains("Failed to load Page UniversalApp6.MainPage", Run("", folder))
    End Sub
End Class
