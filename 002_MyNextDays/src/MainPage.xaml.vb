' Holds the state of the app's main phone page: brushes, appointment lists, date ranges,
' month-grid layout sizes, tile flags and localized text. It also declares WithEvents references
' to the page's named controls. Fields declared Shared are initialized once, before the type is
' first used, and keep their values across page instances; other classes can reach them as
' MainPage members. Several initializers read strings through Localization.ResourceVault by
' numeric key or look up entries in Application.Current.Resources, so those lookups must succeed
' at that moment or the type cannot initialize.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.UserData

Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Fixed brushes built from ARGB components, with alpha 255 meaning fully opaque; OrangeRed,
    ''' for example, is R 255, G 69, B 0. Because each is Shared, a single brush object serves the
    ''' whole application rather than one per page.
    ''' </summary>
    Public Shared colormagenta As New SolidColorBrush(Color.FromArgb(255, 255, 20, 255))
    Public Shared Red As New SolidColorBrush(Color.FromArgb(255, 255, 0, 0))
    Public Shared green As New SolidColorBrush(Color.FromArgb(255, 0, 255, 0))
    Public Shared blue As New SolidColorBrush(Color.FromArgb(255, 0, 0, 255))
    ''' <summary>
    ''' Unlike the neighbouring brushes, yellow and fuchsia come from GetColorFromHexa applied to
    ''' embedded strings, so their colour depends on that text rather than on literal components.
    ''' </summary>
    Public Shared yellow As SolidColorBrush = GetColorFromHexa(Localization.ResourceVault.ReadEmbeddedString(7882))
    Public Shared fuchsia As SolidColorBrush = GetColorFromHexa(Localization.ResourceVault.ReadEmbeddedString(7904))
    Public Shared OrangeRed As New SolidColorBrush(Color.FromArgb(255, 255, 69, 0))
    Public Shared NavajoWhite1 As New SolidColorBrush(Color.FromArgb(255, 255, 222, 173))
    Public Shared HellGrau As New SolidColorBrush(Color.FromArgb(255, 104, 104, 104))
    Public Shared DodgerBlue As New SolidColorBrush(Color.FromArgb(255, 30, 144, 255))
    Public Shared LightSkyBlue As New SolidColorBrush(Color.FromArgb(255, 135, 206, 250))
    Public Shared Salmon As New SolidColorBrush(Color.FromArgb(255, 250, 128, 114))
    Public Shared Black As New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
    Public Shared White As New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    ''' <summary>
    ''' These three brushes have no initializer and stay Nothing until assigned, so any code that
    ''' reads them before assignment must handle Nothing.
    ''' </summary>
    Public Shared colorWeekStandard As SolidColorBrush
    Public Shared colorWeekFortsetzung As SolidColorBrush
    Public Shared colorWeekFullday As SolidColorBrush
    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 21 brushes at indices 0 to 20, each
    ''' starting as Nothing. Kalender, Kalendername and AccountName are declared with the same bound
    ''' of 20.
    ''' </summary>
    Public Shared AccountColor(20) As SolidColorBrush
    Public Shared AccountsFarbe As Boolean = True
    ''' <summary>
    ''' Looked up by key in the application resource dictionary and cast with CType. If the resource
    ''' holds a value of another type, the cast throws during type initialization.
    ''' </summary>
    Public Shared colorTileContrast As SolidColorBrush = CType(Application.Current.Resources(Localization.ResourceVault.ReadEmbeddedString(7926)), SolidColorBrush)
    Public Shared colorTileForeground As SolidColorBrush = CType(Application.Current.Resources(Localization.ResourceVault.ReadEmbeddedString(7970)), SolidColorBrush)
    Public Shared goback As Boolean = True
    ''' <summary>
    ''' appts is the Microsoft.Phone.UserData Appointments object. myList and mytmpList start empty
    ''' and, being Shared, keep their contents across page instances until cleared.
    ''' </summary>
    Public Shared appts As New Appointments()
    Public Shared myList As New List(Of Appointment)
    Public Shared mytmpList As New List(Of Appointment)
    Public Shared ListApp As Appointment
    ''' <summary>
    ''' Holds 29 dates at indices 0 to 28. The largest month layout below, 4 rows by 7 columns in
    ''' portrait normal, gives 28 cells, which fits within these indices.
    ''' </summary>
    Public Shared GridDate(28) As DateTime
    Public Shared mySelectedItemIndex As Integer
    Public Shared EndeDatum As DateTime
    Public Shared StartDatum As DateTime
    Public Shared HorizonForward As Integer
    Public Shared HorizonBack As Integer
    Public Shared curWeek As Integer
    Public Shared maxWeek As Integer
    ''' <summary>
    ''' CDate parses the embedded string with the current culture when the type initializes. Text it
    ''' cannot convert throws InvalidCastException, which surfaces as a TypeInitializationException
    ''' on first use of MainPage.
    ''' </summary>
    Public Shared AppStartTermin As DateTime = CDate(Localization.ResourceVault.ReadEmbeddedString(8014))
    Public Shared lastItem As Integer
    Public Shared DirektWeek As Integer
    ''' <summary>
    ''' These captions are read from embedded resources once, at type initialization, and are not
    ''' re-read if the culture changes later.
    ''' </summary>
    Public Shared DirektWeekString As String = Localization.ResourceVault.ReadEmbeddedString(8042)
    Public Shared DetailsString As String = Localization.ResourceVault.ReadEmbeddedString(8064)
    Public Shared Suchterm As String
    Public Shared Aktualisieren As String = Localization.ResourceVault.ReadEmbeddedString(8082)
    Public Shared AboutText As String
    Public Shared Termine As New List(Of String)
    Public Shared numAccounts As Integer
    ''' <summary>
    ''' Instance counters, unlike the Shared state, start at 0 for each new page object.
    ''' </summary>
    Private _currentAccountIndex As Integer
    Private _answeredAccounts As Integer
    Public Shared Kalender(20) As Boolean
    Public Shared Kalendername(20) As String
    Public Shared AccountName(20) As String
    ''' <summary>
    ''' Holds DateTime.MinValue until assigned; Heute below starts the same way.
    ''' </summary>
    Private _nextWeekStart As DateTime
    Public Shared Heute As DateTime
    ''' <summary>
    ''' Shared flags keep their value across page instances: ErsterAufruf starts True and
    ''' BackFromSettings starts False.
    ''' </summary>
    Public Shared ErsterAufruf As Boolean = True
    Public Shared BackFromSettings As Boolean = False
    Public Shared ZoomFactorWeekView As Single = 2
    ''' <summary>
    ''' CInt converts whatever object the resource holds. A Double such as 22.5 rounds to even,
    ''' giving 22, while a non-numeric value throws during type initialization.
    ''' </summary>
    Public Shared Monthfontsize As Integer = CInt(Application.Current.Resources(Localization.ResourceVault.ReadEmbeddedString(8100)))
    Public Shared Weekfontsize As Integer = CInt(Application.Current.Resources(Localization.ResourceVault.ReadEmbeddedString(8140)))
    Public Shared Dayfontsize As Integer = CInt(Application.Current.Resources(Localization.ResourceVault.ReadEmbeddedString(8180)))
    ''' <summary>
    ''' Month layout sizes as rows by columns for each orientation and variant: portrait normal is 4
    ''' x 7 = 28 cells, portrait Hoch is 3 x 4 = 12, landscape normal is 3 x 7 = 21, and landscape
    ''' Hoch is 2 x 5 = 10.
    ''' </summary>
    Public Shared NumZeilenPortraitMonatNormal As Integer = 4
    Public Shared NumSpaltenPortraitMonatNormal As Integer = 7
    Public Shared NumZeilenPortraitMonatHoch As Integer = 3
    Public Shared NumSpaltenPortraitMonatHoch As Integer = 4
    Public Shared NumZeilenLandscapeMonatNormal As Integer = 3
    Public Shared NumSpaltenLandscapeMonatNormal As Integer = 7
    Public Shared NumZeilenLandscapeMonatHoch As Integer = 2
    Public Shared NumSpaltenLandscapeMonatHoch As Integer = 5
    ''' <summary>
    ''' The default of 6 differs from every row count above. The portrait and landscape current
    ''' values below have no initializer and start at 0.
    ''' </summary>
    Public Shared CurZeilenMonat As Integer = 6
    Public Shared CurZeilenMonatPortrait As Integer
    Public Shared CurZeilenMonatLandscape As Integer
    Public Shared StartWithWeekView As Integer
    Public Shared MainpageLoaded As Boolean = False
    Public Shared portraitbreit As Boolean
    Public Shared landscapebreit As Boolean
    ''' <summary>
    ''' Per-instance text fields start as Nothing until set, so string operations on them before
    ''' assignment must allow for Nothing.
    ''' </summary>
    Private _agendaTitle As String
    Private _todayTitle As String
    Private _tomorrowTitle As String
    Private DaySingular As String
    Private DayPlural As String
    Private HoursPlural As String
    Private HourSingular As String
    Private MinutesSuffix As String
    Private _startDateText As String
    Private _endDateText As String
    Private _monthTitle As String
    Private TimeSuffix As String
    Private MidnightText As String
    Private RelativeSuffix As String
    Public Shared StartTag As DateTime
    Public Shared SelectedColor As SolidColorBrush
    Public Shared WortListe As New List(Of ColorItem)
    Public Shared HongkongEnglish As Boolean = False
    Public Shared Kultur As String = Localization.ResourceVault.ReadEmbeddedString(8220)
    ''' <summary>
    ''' DateTime.Today is read once when the type initializes. curDate therefore keeps that date,
    ''' even if the app stays alive past midnight, until it is reassigned.
    ''' </summary>
    Public Shared curDate As DateTime = DateTime.Today
    Public Shared UserDataStart As DateTime
    Public Shared UserDataEnd As DateTime
    Public Shared LiveTileGenerated As Boolean = False
    Public Shared Pubbitmap As WriteableBitmap
    ''' <summary>
    ''' DisplayStart and DisplayEnde are Doubles with defaults 0 and 24, so the span between them
    ''' starts at 24 and they can hold fractional values.
    ''' </summary>
    Public Shared DisplayStart As Double = 0
    Public Shared DisplayEnde As Double = 24
    ''' <summary>
    ''' In VB, assigning Nothing to a DateTime yields its default, DateTime.MinValue, rather than a
    ''' null. A test against Nothing and a test against DateTime.MinValue therefore give the same
    ''' result.
    ''' </summary>
    Public Shared TagausWoche As DateTime = Nothing
    Public Shared DisplayDaysPerWeek As Integer = 7
    Public Shared AppRahmenFill As Boolean = True
    Public Shared curTheme As Boolean = False
    Public Shared strGanztag As String = Localization.ResourceVault.ReadEmbeddedString(8228)
    ''' <summary>
    ''' Built the same way as yellow and fuchsia, from an embedded string passed to
    ''' GetColorFromHexa.
    ''' </summary>
    Public Shared TileColor As SolidColorBrush = GetColorFromHexa(Localization.ResourceVault.ReadEmbeddedString(8244))
    ''' <summary>
    ''' Tile flags start False and the ShowBack counters start at 0. Being Shared, they keep any
    ''' later changes for as long as the app stays loaded.
    ''' </summary>
    Public Shared ShowWeektile As Boolean = False
    Public Shared ShowMonthtile As Boolean = False
    Public Shared ShowAlldaytile As Boolean = False
    Public Shared ShowNormaltile As Boolean = False
    Public Shared ShowBackNormal As Integer = 0
    Public Shared ShowBackAllday As Integer = 0
    Public Shared ShowBackMonat As Integer = 0
    Public Shared ShowBackWochen As Integer = 0

    '''<summary>
    '''Steuerelement "LayoutRoot".
    '''</summary>
    Friend WithEvents LayoutRoot As Grid

    '''<summary>
    '''Steuerelement "TitlePanel".
    '''</summary>
    Friend WithEvents TitlePanel As StackPanel

    '''<summary>
    '''Steuerelement "InitMessage".
    '''</summary>
    Friend WithEvents InitMessage As Image

    '''<summary>
    '''Steuerelement "ApplicationTitle".
    '''</summary>
    Friend WithEvents ApplicationTitle As TextBlock

    '''<summary>
    '''Steuerelement "PivotMain".
    '''</summary>
    Friend WithEvents PivotMain As Pivot

    '''<summary>
    '''Steuerelement "lblAgenda".
    '''</summary>
    Friend WithEvents lblAgenda As PivotItem

    '''<summary>
    '''Steuerelement "StackApp".
    '''</summary>
    Friend WithEvents StackApp As StackPanel

    '''<summary>
    '''Steuerelement "MainGrid".
    '''</summary>
    Friend WithEvents MainGrid As Grid

    '''<summary>
    '''Steuerelement "Col1".
    '''</summary>
    Friend WithEvents Col1 As ColumnDefinition

    '''<summary>
    '''Steuerelement "Col2".
    '''</summary>
    Friend WithEvents Col2 As ColumnDefinition

    '''<summary>
    '''Steuerelement "StartLabel".
    '''</summary>
    Friend WithEvents StartLabel As TextBlock

    '''<summary>
    '''Steuerelement "StartDate".
    '''</summary>
    Friend WithEvents StartDate As TextBlock

    '''<summary>
    '''Steuerelement "EndLabel".
    '''</summary>
    Friend WithEvents EndLabel As TextBlock

    '''<summary>
    '''Steuerelement "EndDate".
    '''</summary>
    Friend WithEvents EndDate As TextBlock

    '''<summary>
    '''Steuerelement "Rectangle1".
    '''</summary>
    Friend WithEvents Rectangle1 As Rectangle

    '''<summary>
    '''Steuerelement "ListBox1".
    '''</summary>
    Friend WithEvents ListBox1 As ListBox

    '''<summary>
    '''Steuerelement "lblToday".
    '''</summary>
    Friend WithEvents lblToday As PivotItem

    '''<summary>
    '''Steuerelement "StackToday".
    '''</summary>
    Friend WithEvents StackToday As StackPanel

    '''<summary>
    '''Steuerelement "MainGridToday".
    '''</summary>
    Friend WithEvents MainGridToday As Grid

    '''<summary>
    '''Steuerelement "Col1Today".
    '''</summary>
    Friend WithEvents Col1Today As ColumnDefinition

    '''<summary>
    '''Steuerelement "Col2Today".
    '''</summary>
    Friend WithEvents Col2Today As ColumnDefinition

    '''<summary>
    '''Steuerelement "StartDateToday".
    '''</summary>
    Friend WithEvents StartDateToday As TextBlock

    '''<summary>
    '''Steuerelement "EndDateToday".
    '''</summary>
    Friend WithEvents EndDateToday As TextBlock

    '''<summary>
    '''Steuerelement "Rectangle1Today".
    '''</summary>
    Friend WithEvents Rectangle1Today As Rectangle

    '''<summary>
    '''Steuerelement "ListBox1Today".
    '''</summary>
    Friend WithEvents ListBox1Today As ListBox

    '''<summary>
    '''Steuerelement "lblTomorrow".
    '''</summary>
    Friend WithEvents lblTomorrow As PivotItem

    '''<summary>
    '''Steuerelement "StackTomorrow".
    '''</summary>
    Friend WithEvents StackTomorrow As StackPanel

    '''<summary>
    '''Steuerelement "MainGridTomorrow".
    '''</summary>
    Friend WithEvents MainGridTomorrow As Grid

    '''<summary>
    '''Steuerelement "Col1Tomorrow".
    '''</summary>
    Friend WithEvents Col1Tomorrow As ColumnDefinition

    '''<summary>
    '''Steuerelement "Col2Tomorrow".
    '''</summary>
    Friend WithEvents Col2Tomorrow As ColumnDefinition

    '''<summary>
    '''Steuerelement "StartDateTomorrow".
    '''</summary>
    Friend WithEvents StartDateTomorrow As TextBlock

    '''<summary>
    '''Steuerelement "EndDateTomorrow".
    '''</summary>
    Friend WithEvents EndDateTomorrow As TextBlock

    '''<summary>
    '''Steuerelement "Rectangle1Tomorrow".
    '''</summary>
    Friend WithEvents Rectangle1Tomorrow As Rectangle

    '''<summary>
    '''Steuerelement "ListBox1Tomorrow".
    '''</summary>
    Friend WithEvents ListBox1Tomorrow As ListBox

    '''<summary>
    '''Steuerelement "lblWeek".
    '''</summary>
    Friend WithEvents lblWeek As PivotItem

    '''<summary>
    '''Steuerelement "StackWeek".
    '''</summary>
    Friend WithEvents StackWeek As StackPanel

    '''<summary>
    '''Steuerelement "MainGridWeek".
    '''</summary>
    Friend WithEvents MainGridWeek As Grid

    '''<summary>
    '''Steuerelement "Col1Week".
    '''</summary>
    Friend WithEvents Col1Week As ColumnDefinition

    '''<summary>
    '''Steuerelement "Col2Week".
    '''</summary>
    Friend WithEvents Col2Week As ColumnDefinition

    '''<summary>
    '''Steuerelement "StartDateWeek".
    '''</summary>
    Friend WithEvents StartDateWeek As TextBlock

    '''<summary>
    '''Steuerelement "EndDateWeek".
    '''</summary>
    Friend WithEvents EndDateWeek As TextBlock

    '''<summary>
    '''Steuerelement "Rectangle1Week".
    '''</summary>
    Friend WithEvents Rectangle1Week As Rectangle

    '''<summary>
    '''Steuerelement "ListBox1Week".
    '''</summary>
    Friend WithEvents ListBox1Week As ListBox

    '''<summary>
    '''Steuerelement "lblNextWeek".
    '''</summary>
    Friend WithEvents lblNextWeek As PivotItem

    '''<summary>
    '''Steuerelement "StackNextWeek".
    '''</summary>
    Friend WithEvents StackNextWeek As StackPanel

    '''<summary>
    '''Steuerelement "MainGridNextWeek".
    '''</summary>
    Friend WithEvents MainGridNextWeek As Grid

    '''<summary>
    '''Steuerelement "Col1NextWeek".
    '''</summary>
    Friend WithEvents Col1NextWeek As ColumnDefinition

    '''<summary>
    '''Steuerelement "Col2NextWeek".
    '''</summary>
    Friend WithEvents Col2NextWeek As ColumnDefinition

    '''<summary>
    '''Steuerelement "StartDateNextWeek".
    '''</summary>
    Friend WithEvents StartDateNextWeek As TextBlock

    '''<summary>
    '''Steuerelement "EndDateNextWeek".
    '''</summary>
    Friend WithEvents EndDateNextWeek As TextBlock

    '''<summary>
    '''Steuerelement "Rectangle1NextWeek".
    '''</summary>
    Friend WithEvents Rectangle1NextWeek As Rectangle

    '''<summary>
    '''Steuerelement "ListBox1NextWeek".
    '''</summary>
    Friend WithEvents ListBox1NextWeek As ListBox

    '''<summary>
    '''Steuerelement "appBarButton3".
    '''</summary>
    Friend WithEvents appBarButton3 As ApplicationBarIconButton

    '''<summary>
    '''Steuerelement "mnuAbout".
    '''</summary>
    Friend WithEvents mnuAbout As ApplicationBarMenuItem

    '''<summary>
    '''Steuerelement "mnuSettings".
    '''</summary>
    Friend WithEvents mnuSettings As ApplicationBarMenuItem

    '''<summary>
    '''Steuerelement "mnuMonth".
    '''</summary>
    Friend WithEvents mnuMonth As ApplicationBarMenuItem

    '''<summary>
    '''Steuerelement "mnuTagesansicht".
    '''</summary>
    Friend WithEvents mnuTagesansicht As ApplicationBarMenuItem

    '''<summary>
    '''Steuerelement "mnuWochenansicht".
    '''</summary>
    Friend WithEvents mnuWochenansicht As ApplicationBarMenuItem

    ''' <summary>
    ''' Instance field, so each new MainPage object starts with False regardless of the Shared state
    ''' above.
    ''' </summary>
    Private _initialized As Boolean

End Class
