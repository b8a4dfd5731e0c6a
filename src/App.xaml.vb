' Starts Application Insights telemetry and then loads the app's XAML. On launch it makes sure the
' window holds a root Frame and shows MainPage in it. Navigation failures are turned into
' exceptions, and suspension completes at once.
Imports Microsoft.ApplicationInsights
Imports Microsoft.ApplicationInsights.DataContracts
Imports Microsoft.ApplicationInsights.Extensibility
Imports Microsoft.ApplicationInsights.Extensibility.Windows
Imports Microsoft.ApplicationInsights.Channel
Imports Microsoft.ApplicationInsights.Extensibility.Implementation
#If NETFX_CORE Then
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation
Imports Windows.ApplicationModel
Imports Windows.ApplicationModel.Activation

#End If

NotInheritable Partial Class App
    Inherits Application
    Public Sub New()
        ' Runs before InitializeComponent so that telemetry starts before any XAML loads; the two
        ' collector flags are combined with Or so that both are enabled.
        WindowsAppInitializer.InitializeAsync(WindowsCollectors.Metadata Or WindowsCollectors.Session)
        Me.InitializeComponent()
    End Sub
    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
#If DEBUG Then
        If Debugger.IsAttached Then
            DebugSettings.EnableFrameRateCounter = False
        End If
#End If
        ' TryCast returns Nothing when the window has no content or its content is not a Frame,
        ' and either case leads to a new frame.
        Dim rootFrame As Frame = TryCast(Window.Current.Content, Frame)
        If rootFrame Is Nothing Then
            rootFrame = New Frame()
            AddHandler rootFrame.NavigationFailed, AddressOf OnNavigationFailed
            If e.PreviousExecutionState = ApplicationExecutionState.Terminated Then
            End If
            Window.Current.Content = rootFrame
        End If
        ' Navigation happens only when the frame is empty, so a launch that finds an existing page
        ' keeps that page; e.Arguments becomes the page's navigation parameter.
        If rootFrame.Content Is Nothing Then
            rootFrame.Navigate(GetType(MainPage), e.Arguments)
        End If
        Window.Current.Activate()
    End Sub
    Private Sub OnNavigationFailed(sender As Object, e As NavigationFailedEventArgs)
        ' Any failed navigation becomes an exception that names the page type that could not load.
        Throw New Exception("Failed to load Page " + e.SourcePageType.FullName)
    End Sub
    Private Sub OnSuspending(sender As Object, e As SuspendingEventArgs) Handles Me.Suspending
        ' The deferral is completed right away, so nothing delays suspension.
        Dim deferral As SuspendingDeferral = e.SuspendingOperation.GetDeferral()
        deferral.Complete()
    End Sub
End Class
