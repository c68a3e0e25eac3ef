Imports System.Windows
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Marketplace
Imports Microsoft.Phone.Shell

Partial Public Class App
    Inherits Application

    Public Shared CurrentContact As Microsoft.Phone.UserData.Contact
    Public Shared appt As Microsoft.Phone.UserData.Appointment
    Public myAppList As New List(Of Microsoft.Phone.UserData.Appointment)
    Private _rootFrame As PhoneApplicationFrame
    Private Shared _isTrial As Boolean
    Private _phoneApplicationInitialized As Boolean = False

    ''' <summary>
    ''' The ViewModel used in the application.
    ''' </summary>
    Private Shared _viewModel As MainViewModel = Nothing

    Public Shared BingApiKey As String = "YOUR_BING_MAPS_API_KEY"

    ''' <summary>
    ''' The ViewModel used in the application, created on first use.
    ''' </summary>
    Public Shared ReadOnly Property ViewModel() As MainViewModel
        Get
            If _viewModel Is Nothing Then
                _viewModel = New MainViewModel()
            End If
            Return _viewModel
        End Get
    End Property

    ''' <summary>
    ''' The root frame of the phone application.
    ''' </summary>
    Public Property RootFrame() As PhoneApplicationFrame
        Get
            Return _rootFrame
        End Get
        Set(value As PhoneApplicationFrame)
            _rootFrame = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        InitializePhoneApplication()
        ' Runs after InitializeComponent because it reads a resource that App.xaml loads and
        ' clears the merged dictionaries App.xaml set up.
        LoadThemeDictionary()

        ' The frame counter and disabled idle detection apply only while a debugger is attached,
        ' so the phone does not lock for idleness during debugging.
        If Debugger.IsAttached Then
            Application.Current.Host.Settings.EnableFrameRateCounter = True
            PhoneApplicationService.Current.UserIdleDetectionMode = IdleDetectionMode.Disabled
        End If
    End Sub

    ' Loads the resource dictionary that matches the phone's current theme
    Private Sub LoadThemeDictionary()
        Dim dictionaries As PresentationFrameworkCollection(Of ResourceDictionary) = Resources.MergedDictionaries
        ' Clearing first leaves exactly one merged dictionary, so the theme styles are replaced
        ' rather than stacked on top of any App.xaml declared.
        dictionaries.Clear()
        Dim source As String
        Dim dictionary As ResourceDictionary
        ' This resource must hold a Visibility: Visible picks the first dictionary, any other
        ' value the second.
        Dim themeVisibility As Visibility = CType(Resources("PhoneDarkThemeVisibility"), Visibility)
        If themeVisibility = Visibility.Visible Then
            source = "DICTIONARY_URI_PLACEHOLDER_1"
        Else
            source = "DICTIONARY_URI_PLACEHOLDER_2"
        End If
        dictionary = New ResourceDictionary()
        With dictionary
            .Source = New Uri(source, UriKind.Relative)
        End With
        dictionaries.Add(dictionary)
    End Sub

#Region "Phone application initialization"

    ''' <summary>
    ''' Gets a value indicating whether this app is in trial or full mode.
    ''' </summary>
    ''' <value>
    ''' 	<c>true</c> if this instance is trial; otherwise, <c>false</c>.
    ''' </value>
    Public Shared Property IsTrial() As Boolean
        Get
            Return _isTrial
        End Get
        Private Set(value As Boolean)
            _isTrial = value
        End Set
    End Property

    ''' <summary>
    ''' Sets IsTrial from the marketplace license.
    ''' </summary>
    Private Sub SetLicenseBasedContext()

        ' Determine context based on whether the app is in trial mode.
        Dim licenseInfo As New LicenseInformation()

        ' A new LicenseInformation is queried on each launch and activation, so IsTrial follows a
        ' purchase made while the app was in the background.
        IsTrial = licenseInfo.IsTrial()
    End Sub

    ' Code to execute when the application is launching (eg, from Start)
    ' This code will not execute when the application is reactivated
    Private Sub Application_Launching(sender As Object, e As Microsoft.Phone.Shell.LaunchingEventArgs)
        SetLicenseBasedContext()
    End Sub

    ' Code to execute when the application is activated (brought to foreground)
    ' This code will not execute when the application is first launched
    Private Sub Application_Activated(sender As Object, e As Microsoft.Phone.Shell.ActivatedEventArgs)
        ' Launching does not fire on reactivation, so the licence is read again here as well.
        SetLicenseBasedContext()

        ' The guard skips a reload when the view model kept its data while the app was in the
        ' background.
        If Not ViewModel.IsDataLoaded Then
            ViewModel.LoadData()
        End If
    End Sub

    ' Code to execute when the application is deactivated (sent to background)
    ' This code will not execute when the application is closing
    Private Sub Application_Deactivated(sender As Object, e As Microsoft.Phone.Shell.DeactivatedEventArgs)

    End Sub

    ' Code to execute when the application is closing (eg, user hit Back)
    ' This code will not execute when the application is deactivated
    Private Sub Application_Closing(sender As Object, e As Microsoft.Phone.Shell.ClosingEventArgs)

    End Sub

    ' Code to execute if a navigation fails
    Private Sub RootFrame_NavigationFailed(sender As Object, e As System.Windows.Navigation.NavigationFailedEventArgs)
        If Diagnostics.Debugger.IsAttached Then
            ' A navigation has failed; break into the debugger
            Diagnostics.Debugger.Break()
        End If
    End Sub

    ' Code to execute on Unhandled Exceptions
    Private Sub Application_UnhandledException(sender As Object, e As System.Windows.ApplicationUnhandledExceptionEventArgs) Handles MyBase.UnhandledException
        If Diagnostics.Debugger.IsAttached Then
            ' An unhandled exception has occurred; break into the debugger
            Diagnostics.Debugger.Break()
        End If
    End Sub

    ' Creates the root frame once; it becomes the root visual after the first navigation
    Private Sub InitializePhoneApplication()
        ' A second call does nothing, so RootFrame and its handlers are created only once.
        If _phoneApplicationInitialized Then
            Return
        End If

        RootFrame = New PhoneApplicationFrame()
        AddHandler RootFrame.Navigated, AddressOf CompleteInitializePhoneApplication
        AddHandler RootFrame.NavigationFailed, AddressOf RootFrame_NavigationFailed

        _phoneApplicationInitialized = True
    End Sub

    Private Sub CompleteInitializePhoneApplication(sender As Object, e As NavigationEventArgs)
        ' The frame becomes the root visual only after the first navigation, so the first page is
        ' shown instead of an empty frame.
        If RootVisual IsNot RootFrame Then
            RootVisual = RootFrame
        End If

        ' Removing the handler makes this run for the first navigation only.
        RemoveHandler RootFrame.Navigated, AddressOf CompleteInitializePhoneApplication
    End Sub

#End Region

End Class
