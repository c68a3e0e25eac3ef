' A phone page lays out four weeks in a Pivot, one PivotItem per week and seven title/list pairs
' per week, 28 day lists in all. The constructor builds the markup elements first, then sets
' per-culture label strings, scales several layout heights by MainPage.ZoomFactorWeekView and
' gives each day list its running number. When the user navigates away, the selected pivot index
' is written to the application's transient state. Shared date helpers return the Monday that
' starts a week and an ISO 8601 week number packed as year * 100 + week.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports System.IO.IsolatedStorage
Imports System.Threading

Partial Public Class PivotWeek
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    Private _pivotIndex As Integer
    ''' <summary>
    ''' Header texts are kept per week and per orientation, portrait and landscape, eight strings
    ''' that all start as Nothing.
    ''' </summary>
    Private _weekOnePortraitHeaderText As String = Nothing
    Private _weekTwoPortraitHeaderText As String = Nothing
    Private _weekThreePortraitHeaderText As String = Nothing
    Private _weekFourPortraitHeaderText As String = Nothing
    Private _weekOneLandscapeHeaderText As String = Nothing
    Private _weekTwoLandscapeHeaderText As String = Nothing
    Private _weekThreeLandscapeHeaderText As String = Nothing
    Private _weekFourLandscapeHeaderText As String = Nothing
    Private _layoutPhase As Integer = 0
    ''' <summary>
    ''' These initial values never survive construction, because every branch of the culture Select
    ''' in New, Case Else included, assigns _cultureTitle, _cultureSubtitle and _privateSubjectText.
    ''' </summary>
    Private _privateSubjectText As String = "0"
    Private _subjectText As String
    Private _lastsExactlyOneDay As Boolean
    ''' <summary>
    ''' Expansion state is tracked separately for each of the four weeks in each orientation, eight
    ''' flags that all start False.
    ''' </summary>
    Private _weekOnePortraitExpanded As Boolean = False
    Private _weekOneLandscapeExpanded As Boolean = False
    Private _weekTwoPortraitExpanded As Boolean = False
    Private _weekTwoLandscapeExpanded As Boolean = False
    Private _weekThreePortraitExpanded As Boolean = False
    Private _weekThreeLandscapeExpanded As Boolean = False
    Private _weekFourPortraitExpanded As Boolean = False
    Private _weekFourLandscapeExpanded As Boolean = False
    Private _listHeight1 As Integer = 460
    Private _listHeight2 As Integer = 360
    Private _headerHeight As Integer = 168
    Private _collapsedHeight As Integer = 672
    Private _contentWidth As Integer = 460
    Private _altContentWidth As Integer = 752
    Private _compactHeight As Integer = 360
    Private _expandedHeight As Integer = 720
    ''' <summary>
    ''' The initial values of _portraitExpandedHeight, _portraitExpandedRowHeight and
    ''' _expandedHeight are replaced in New by zoom-scaled values, so changing them here has no
    ''' effect on a constructed page.
    ''' </summary>
    Private _portraitExpandedHeight As Integer = 1344
    Private _portraitExpandedRowHeight As Integer = 336
    Private _footerHeight As Integer = 168
    Private _landscapeExpandedRowHeight As Integer = 360
    Private _landscapeCompactRowHeight As Integer = 168
    Private _cultureTitle As String = Nothing
    Private _cultureSubtitle As String = "
"

    ''' <summary>
    ''' These element references are filled in by InitializeComponent from the page markup, so they
    ''' stay Nothing until it has run.
    ''' </summary>
    Friend WithEvents LayoutRoot As Grid
    Friend WithEvents TitlePanel As StackPanel
    Friend WithEvents ApplicationTitle As TextBlock
    Friend WithEvents WeekPivot As Pivot
    ''' <summary>
    ''' Each of the four PivotItem blocks has the same shape: seven TextBlock/ListBox pairs, one
    ''' GridTitel9n TextBlock, and eight rectangles, four ending in p and four ending in l.
    ''' </summary>
    Friend WithEvents myPivotItem1 As PivotItem
    Friend WithEvents Main1 As Grid
    Friend WithEvents ContentPanel1 As Grid
    Friend WithEvents TagesTitel01 As TextBlock
    Friend WithEvents ListBox01 As ListBox
    Friend WithEvents TagesTitel02 As TextBlock
    Friend WithEvents ListBox02 As ListBox
    Friend WithEvents TagesTitel03 As TextBlock
    Friend WithEvents ListBox03 As ListBox
    Friend WithEvents TagesTitel04 As TextBlock
    Friend WithEvents ListBox04 As ListBox
    Friend WithEvents TagesTitel05 As TextBlock
    Friend WithEvents ListBox05 As ListBox
    Friend WithEvents TagesTitel06 As TextBlock
    Friend WithEvents ListBox06 As ListBox
    Friend WithEvents TagesTitel07 As TextBlock
    Friend WithEvents ListBox07 As ListBox
    Friend WithEvents GridTitel91 As TextBlock
    Friend WithEvents rectBalken1Vertp As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor1p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor2p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor3p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Vertl As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor1l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor2l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken1Hor3l As System.Windows.Shapes.Rectangle
    Friend WithEvents myPivotItem2 As PivotItem
    Friend WithEvents ContentPanel2 As Grid
    Friend WithEvents TagesTitel08 As TextBlock
    Friend WithEvents ListBox08 As ListBox
    Friend WithEvents TagesTitel09 As TextBlock
    Friend WithEvents ListBox09 As ListBox
    Friend WithEvents TagesTitel10 As TextBlock
    Friend WithEvents ListBox10 As ListBox
    Friend WithEvents TagesTitel11 As TextBlock
    Friend WithEvents ListBox11 As ListBox
    Friend WithEvents TagesTitel12 As TextBlock
    Friend WithEvents ListBox12 As ListBox
    Friend WithEvents TagesTitel13 As TextBlock
    Friend WithEvents ListBox13 As ListBox
    Friend WithEvents TagesTitel14 As TextBlock
    Friend WithEvents ListBox14 As ListBox
    Friend WithEvents GridTitel92 As TextBlock
    Friend WithEvents rectBalken2Vertp As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor1p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor2p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor3p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Vertl As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor1l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor2l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken2Hor3l As System.Windows.Shapes.Rectangle
    Friend WithEvents myPivotItem3 As PivotItem
    Friend WithEvents ContentPanel3 As Grid
    Friend WithEvents TagesTitel15 As TextBlock
    Friend WithEvents ListBox15 As ListBox
    Friend WithEvents TagesTitel16 As TextBlock
    Friend WithEvents ListBox16 As ListBox
    Friend WithEvents TagesTitel17 As TextBlock
    Friend WithEvents ListBox17 As ListBox
    Friend WithEvents TagesTitel18 As TextBlock
    Friend WithEvents ListBox18 As ListBox
    Friend WithEvents TagesTitel19 As TextBlock
    Friend WithEvents ListBox19 As ListBox
    Friend WithEvents TagesTitel20 As TextBlock
    Friend WithEvents ListBox20 As ListBox
    Friend WithEvents TagesTitel21 As TextBlock
    Friend WithEvents ListBox21 As ListBox
    Friend WithEvents GridTitel93 As TextBlock
    Friend WithEvents rectBalken3Vertp As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor1p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor2p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor3p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Vertl As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor1l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor2l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken3Hor3l As System.Windows.Shapes.Rectangle
    Friend WithEvents myPivotItem4 As PivotItem
    Friend WithEvents ContentPanel4 As Grid
    Friend WithEvents TagesTitel22 As TextBlock
    Friend WithEvents ListBox22 As ListBox
    Friend WithEvents TagesTitel23 As TextBlock
    Friend WithEvents ListBox23 As ListBox
    Friend WithEvents TagesTitel24 As TextBlock
    Friend WithEvents ListBox24 As ListBox
    Friend WithEvents TagesTitel25 As TextBlock
    Friend WithEvents ListBox25 As ListBox
    Friend WithEvents TagesTitel26 As TextBlock
    Friend WithEvents ListBox26 As ListBox
    Friend WithEvents TagesTitel27 As TextBlock
    Friend WithEvents ListBox27 As ListBox
    Friend WithEvents TagesTitel28 As TextBlock
    Friend WithEvents ListBox28 As ListBox
    Friend WithEvents GridTitel94 As TextBlock
    Friend WithEvents rectBalken4Vertp As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor1p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor2p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor3p As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Vertl As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor1l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor2l As System.Windows.Shapes.Rectangle
    Friend WithEvents rectBalken4Hor3l As System.Windows.Shapes.Rectangle

    Private _isInitialized As Boolean

    Public Sub New()
        InitializeComponent()

        ' Any culture value not listed here, including an unset one, falls through to Case Else.
        Select Case MainPage.Kultur
            Case "de-DE"
                _cultureTitle = "(kw)  "
                _cultureSubtitle = "-----------
"
                _privateSubjectText = "

"
            Case "it-IT"
                _cultureTitle = "(wk)  "
                _privateSubjectText = "
"
                _cultureSubtitle = "----------
"
            Case "es-ES"
                _cultureTitle = "(sn)  "
                _cultureSubtitle = "-----------
"
                _privateSubjectText = "

"
            Case "da-DK"
                _cultureTitle = "(wk)  "
                _cultureSubtitle = "-----------
"
                _privateSubjectText = "

"
            Case Else
                _cultureTitle = "(wk)  "
                _cultureSubtitle = "----------
"
                _privateSubjectText = "
"
        End Select

        ' The base sizes are multiplied by the zoom factor. With a factor of 2, for example, the
        ' portrait row height becomes 336, the portrait expanded height 1356 and the expanded
        ' height 720.
        _portraitExpandedRowHeight = 168 * MainPage.ZoomFactorWeekView
        _portraitExpandedHeight = 678 * MainPage.ZoomFactorWeekView
        _expandedHeight = 360 * MainPage.ZoomFactorWeekView
        ' The day lists are numbered 1 to 28 in order, seven per week page, so a list's Tag gives
        ' its position in the four-week span: the first list of the second week carries 8 and the
        ' last list of the fourth week carries 28.
        ListBox01.Tag = 1
        ListBox02.Tag = 2
        ListBox03.Tag = 3
        ListBox04.Tag = 4
        ListBox05.Tag = 5
        ListBox06.Tag = 6
        ListBox07.Tag = 7
        _weekTwoDay1List.Tag = 8
        _weekTwoDay2List.Tag = 9
        _weekTwoDay3List.Tag = 10
        _weekTwoDay4List.Tag = 11
        _weekTwoDay5List.Tag = 12
        _weekTwoDay6List.Tag = 13
        _weekTwoDay7List.Tag = 14
        _weekThreeDay1List.Tag = 15
        _weekThreeDay2List.Tag = 16
        _weekThreeDay3List.Tag = 17
        _weekThreeDay4List.Tag = 18
        _weekThreeDay5List.Tag = 19
        _weekThreeDay6List.Tag = 20
        _weekThreeDay7List.Tag = 21
        _weekFourDay1List.Tag = 22
        _weekFourDay2List.Tag = 23
        _weekFourDay3List.Tag = 24
        _weekFourDay4List.Tag = 25
        _weekFourDay5List.Tag = 26
        weekFourDay6List.Tag = 27
        weekFourDay7List.Tag = 28

        MainPage.ErsterAufruf = False

    End Sub

    Private Sub OnRefreshTick(ByVal sender As Object, ByVal e As EventArgs)

        Try
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        ' PhoneApplicationService.Current.State is kept only for the running application session
        ' and is not written to storage.
        Dim appSettings As IDictionary(Of String, Object) = PhoneApplicationService.Current.State
        ' Dictionary.Add throws on a key that already exists, so any value stored on an earlier
        ' visit is removed before the current pivot index is added.
        If appSettings.ContainsKey("CalendarData") Then
            appSettings.Remove("CalendarData")
        End If
        appSettings.Add("CalendarData", Me.WeekPivot.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Returns the Monday of the Monday-to-Sunday week that contains dtNow, keeping its time of
    ''' day. DayOfWeek counts Sunday as 0, so Sunday steps back six days. Any other day steps back
    ''' DayOfWeek - 1 days, so a Wednesday (3) moves back 2.
    ''' </summary>
    Public Shared Function FirstDayOfWeek(dtNow As DateTime) As DateTime
        If dtNow.DayOfWeek = DayOfWeek.Sunday Then
            Return dtNow.AddDays(-6)
        Else
            Return dtNow.AddDays(-dtNow.DayOfWeek + 1)
        End If
    End Function

    ''' <summary>
    ''' January 4 always lies in ISO week 1, so the Monday of that date's week is where week 1
    ''' starts. Sunday is remapped from 0 to 7 so that it steps back six days instead of moving
    ''' forward. If January 4 is a Saturday (6), the result is five days earlier, December 30 of the
    ''' previous year.
    ''' </summary>
    Public Shared Function GetIsoWeekOne(Year As Integer) As DateTime
        Dim result As DateTime

        result = New DateTime(Year, 1, 4)
        Dim dayNumber As Integer = CInt(result.DayOfWeek)
        If dayNumber = 0 Then dayNumber = 7

        Return result.AddDays(1 - dayNumber)
    End Function

    ''' <summary>
    ''' Returns year * 100 + week, where the year is the ISO week-based year and not always dt.Year.
    ''' A date 10 days after its year's week-1 Monday gives 10 \ 7 + 1 = 2, so year Y encodes as Y *
    ''' 100 + 2.
    ''' </summary>
    Public Shared Function GetIsoWeek(dt As DateTime) As Integer
        Dim Year As Integer = dt.Year
        Dim result As DateTime

        ' Week 1 of the next year can start no earlier than December 29, which happens when
        ' January 4 is a Sunday. Only dates from that day on need to be checked against the next
        ' year's week 1.
        If (dt >= New DateTime(Year, 12, 29)) Then

            result = GetIsoWeekOne(Year + 1)
            ' If the date falls before the next year's week 1, it still belongs to the current
            ' year's final week. Otherwise it is counted as week 1 of the next year, and Year is
            ' advanced so the encoding uses that year.
            If dt < result Then
                result = GetIsoWeekOne(Year)
            Else
                Year += 1
            End If

        Else
            result = GetIsoWeekOne(Year)
            ' Early January days before the current year's week-1 Monday belong to the last week
            ' of the previous year.
            If dt < result Then
                ' Interlocked.Decrement lowers Year in place and returns the new value, so the
                ' week-1 Monday and the encoded year both come from the previous year.
                result = GetIsoWeekOne(Interlocked.Decrement(Year))
            End If
        End If

        ' Integer division of whole elapsed days by 7, plus 1, turns the offset from the week-1
        ' Monday into a one-based week index. Days 0 to 6 fall in week 1.
        Return Year * 100 + ((dt - result).Days \ 7 + 1)
    End Function


End Class
