' A plain stand-in for the Windows Runtime (its XAML framework, map control and map services, the
' app model) and for the Windows-app telemetry, so that the app builds and runs on this machine: the
' window is drawn as text and standard input clicks its buttons.
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation
Imports Windows.Devices.Geolocation
Imports Windows.UI.Xaml.Controls
Namespace Windows.Foundation
    Public Structure Point
        Public X, Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
    End Structure
End Namespace

Namespace Windows.Devices.Geolocation
    Public Structure BasicGeoposition
        Public Latitude, Longitude As Double
    End Structure

    Public Class Geopoint
        Public Position As BasicGeoposition
        Public Sub New(position As BasicGeoposition)
            Me.Position = position
        End Sub
    End Class
End Namespace

Namespace Windows.Storage.Streams
    Public Class RandomAccessStreamReference
        Public Uri As Uri
        Public Shared Function CreateFromUri(uri As Uri) As RandomAccessStreamReference
            Return New RandomAccessStreamReference With {.Uri = uri}
        End Function
    End Class
End Namespace

Namespace Windows.ApplicationModel
    Public Class SuspendingEventArgs
        Public SuspendingOperation As New SuspendingOperation
    End Class

    Public Class SuspendingOperation
        Public Function GetDeferral() As SuspendingDeferral
            Return New SuspendingDeferral
        End Function
    End Class

    Public Class SuspendingDeferral
        ''' <summary>
        ''' Unlike the Windows Runtime, where completing the deferral only lets suspension go on,
        ''' this stub prints Suspended, which the tests look for.
        ''' </summary>
        Public Sub Complete()
            Console.WriteLine("Suspended")
        End Sub
    End Class
End Namespace

Namespace Windows.ApplicationModel.Activation
    Public Enum ApplicationExecutionState
        NotRunning
        Running
        Terminated
    End Enum

    Public Class LaunchActivatedEventArgs
        Public PreviousExecutionState As ApplicationExecutionState
        Public Arguments As String
    End Class
End Namespace

Namespace Windows.UI.Xaml
    Public Class RoutedEventArgs
    End Class

    Public Class FrameworkElement
        Public Event Loaded(sender As Object, e As RoutedEventArgs)
        Friend Sub OnLoaded()
            RaiseEvent Loaded(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class DebugSettings
        Public EnableFrameRateCounter As Boolean
    End Class

    Public Class Application
        Public Event Suspending(sender As Object, e As SuspendingEventArgs)
        Public DebugSettings As New DebugSettings

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ' Makes each x:Name'd element of the XAML file and sets it on the component's field of that name.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
            ' Unlike Windows, which builds the whole XAML tree, this stub makes only x:Name'd
            ' elements, and copies an attribute, as a string, only onto a public field of that
            ' name.
            For Each node In XDocument.Load(AppContext.BaseDirectory & resourceLocator.AbsolutePath).Descendants()
                Dim name = node.Attribute(x + "Name")
                If name Is Nothing Then Continue For
                Dim field = component.GetType().GetProperty(name.Value, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim element As FrameworkElement = Activator.CreateInstance(field.PropertyType)
                For Each attribute In node.Attributes()
                    field.PropertyType.GetField(attribute.Name.LocalName)?.SetValue(element, attribute.Value)
                Next
                field.SetValue(component, element)
                CType(component, Page).Elements(name.Value) = element
            Next
        End Sub

        ''' <summary>
        ''' Unlike the Windows Runtime, which runs a message loop, this stub launches once, then
        ''' treats each input line as a relaunch or a button click until input ends, then raises
        ''' Suspending.
        ''' </summary>
        Public Shared Sub Start(callback As Func(Of Application))
            callback().Run()
        End Sub

        Private Sub Run()
            OnLaunched(New LaunchActivatedEventArgs)
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                If line = "launch" Then
                    OnLaunched(New LaunchActivatedEventArgs With {.PreviousExecutionState = ApplicationExecutionState.Running})
                Else
                    Dim page As Page = CType(Window.Current.Content, Frame).Content
                    Dim button = page.Elements.Values.OfType(Of Button).FirstOrDefault(Function(b) line.Equals(b.Content))
                    If button Is Nothing Then
                        Console.WriteLine("No button " & line)
                    Else
                        button.OnClick()
                        Window.Current.Activate()
                    End If
                End If
                line = Console.ReadLine()
            Loop
            RaiseEvent Suspending(Me, New SuspendingEventArgs)
        End Sub
    End Class

    Public Class Window
        Public Shared Current As New Window
        Public Content As Object

        ' Draws the page shown as text: a line for each named element, with its state.
        Public Sub Activate()
            For Each element In CType(CType(Content, Frame).Content, Page).Elements
                Console.WriteLine(element.Key & ": " & Describe(element.Value))
            Next
        End Sub

        Private Shared Function Describe(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is IConvertible OrElse TypeOf value Is Uri Then Return $"{value}"
            If TypeOf value Is IEnumerable Then Return "[" & String.Join(", ", CType(value, IEnumerable).Cast(Of Object).Select(AddressOf Describe)) & "]"
            Return "{" & String.Join(", ", value.GetType().GetFields().Select(Function(f) f.Name & "=" & Describe(f.GetValue(value)))) & "}"
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Navigation
    Public Class NavigationFailedEventArgs
        Public SourcePageType As Type
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls
    Public Class Page
        Friend Elements As New Dictionary(Of String, FrameworkElement)
    End Class

    Public Class Button
        Inherits FrameworkElement
        Public Content As Object
        Public Event Click(sender As Object, e As RoutedEventArgs)
        Friend Sub OnClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class Frame
        Public Content As Object
        Public Event NavigationFailed(sender As Object, e As Navigation.NavigationFailedEventArgs)

        Public Function Navigate(sourcePageType As Type, parameter As Object) As Boolean
            Dim page As Page
            Try
                page = Activator.CreateInstance(sourcePageType)
            Catch
                RaiseEvent NavigationFailed(Me, New Navigation.NavigationFailedEventArgs With {.SourcePageType = sourcePageType})
                Return False
            End Try
            Content = page
            For Each element In page.Elements.Values
                element.OnLoaded()
            Next
            Return True
        End Function
    End Class
End Namespace

Namespace Windows.UI.Xaml.Controls.Maps
    Public Enum MapStyle
        Road
        Aerial3DWithRoads
    End Enum

    Public Class MapIcon
        Public Title As String
        Public Location As Geopoint
        Public NormalizedAnchorPoint As Foundation.Point
        Public Image As Storage.Streams.RandomAccessStreamReference
        Public ZIndex As Integer
    End Class

    Public Class MapScene
        Public Location As Geopoint
        Public Radius, Heading, Pitch As Double
        Public Shared Function CreateFromLocationAndRadius(location As Geopoint, radiusInMeters As Double, headingInDegrees As Double, pitchInDegrees As Double) As MapScene
            Return New MapScene With {.Location = location, .Radius = radiusInMeters, .Heading = headingInDegrees, .Pitch = pitchInDegrees}
        End Function
    End Class

    Public Class StreetsidePanorama
        Public Location As Geopoint
        ''' <summary>
        ''' Unlike the real service, which may find no panorama nearby, this stub always returns one
        ''' at exactly the given location.
        ''' </summary>
        Public Shared Function FindNearbyAsync(location As Geopoint) As Task(Of StreetsidePanorama)
            Return Task.FromResult(New StreetsidePanorama With {.Location = location})
        End Function
    End Class

    Public Class StreetsideExperience
        Public Panorama As StreetsidePanorama
        Public Sub New(panorama As StreetsidePanorama)
            Me.Panorama = panorama
        End Sub
    End Class

    Public Class MapControl
        Inherits FrameworkElement
        Public Center As Geopoint
        Public ZoomLevel As Double
        Public Style As MapStyle
        Public Scene As MapScene
        Public CustomExperience As StreetsideExperience
        Public MapElements As New List(Of MapIcon)
        ''' <summary>
        ''' Both are fixed to True here, while in Windows they depend on the device and the map
        ''' service.
        ''' </summary>
        Public ReadOnly Property Is3DSupported As Boolean = True
        Public ReadOnly Property IsStreetsideSupported As Boolean = True

        ''' <summary>
        ''' Unlike Windows, whose result reports whether the scene was set, this stub sets the scene
        ''' and center at once and always returns True.
        ''' </summary>
        Public Function TrySetSceneAsync(scene As MapScene) As Task(Of Boolean)
            Me.Scene = scene
            Center = scene.Location
            Return Task.FromResult(True)
        End Function
    End Class
End Namespace

Namespace Microsoft.ApplicationInsights.Extensibility.Windows
    <Flags>
    Public Enum WindowsCollectors
        Metadata = 1
        Session = 2
    End Enum

    ' Stands in for a telemetry service that can't be reached: sends nothing.
    Public Class WindowsAppInitializer
        Public Shared Function InitializeAsync(collectors As WindowsCollectors) As Task
            Console.WriteLine("Telemetry started (nothing sent): " & collectors.ToString())
            Return Task.CompletedTask
        End Function
    End Class
End Namespace
