' Shows one week of phone calendar appointments as a time grid. Each day is a column, the visible
' hours run top to bottom on a canvas, and all-day or multi-day entries go into a separate list
' above it. ScanAppointments starts one asynchronous search per calendar account for the week that
' begins at StartVonDate. ScanAppointmentsCompleted counts replies per account; once every account
' has answered, it copies the results, lets TreeCleaner keep those that overlap the week, and
' calls Gridaufbau to redraw. Gridaufbau rebuilds the header with Titelupdate and the grid with
' Raster, then lays out overlapping boxes side by side. Week buttons, the one-second timer, drags,
' pinches and orientation changes all lead back to a rescan or a redraw, and taps store the chosen
' appointment in MainPage.ListApp before the details page opens.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.UserData

Partial Public Class Page5
    Inherits PhoneApplicationPage

#Region "Variablendeklaration"


    ''' <summary>
    ''' ApptHeight is the canvas height in pixels for the whole visible hour span, and every
    ''' vertical position is a fraction of it. ApptWidthColum is the portrait canvas width. offset
    ''' is 0 in portrait and 1 in landscape. The orientation handler sets it, and Gridaufbau and
    ''' CanvasResize read it to choose text content, list height and canvas height.
    ''' </summary>
    Private ApptHeight As Double = 1800, ApptWidthColum As Double = 480, offset As Integer = 0


    ''' <summary>
    ''' WidthCanvas is the current canvas width. The orientation handler switches it between
    ''' ApptWidthColum and 728, and Raster, Titelupdate and Gridaufbau derive every column width
    ''' from it.
    ''' </summary>
    Dim WeekWidth As Double = 768.0, WidthCanvas As Double = ApptWidthColum
    Dim curScrollPosition As Double
    Dim ScanReady As Boolean = False
    Dim numWeekTapped As Integer
    ''' <summary>
    ''' Number of accounts that have answered at least once in the current scan.
    ''' ScanAppointmentsCompleted recounts it on each reply and compares it with
    ''' MainPage.numAccounts to decide when to draw.
    ''' </summary>
    Dim scannedAccounts As Integer
    ''' <summary>
    ''' Replies received per account number in the current scan, indexed from 1; slots 0 to 20
    ''' exist. ScanAppointments zeroes it, so a second reply from the same account does not add its
    ''' results again.
    ''' </summary>
    Private myAppointmentcount As Integer() = New Integer(20) {}


    ''' <summary>
    ''' AppointmentListAll gathers search results as replies arrive. AppointmentListSingle receives
    ''' a copy once all accounts have replied. AppointmentListDisplay holds what TreeCleaner keeps
    ''' for the shown week, and Gridaufbau sorts and draws it.
    ''' </summary>
    Private AppointmentListSingle As New List(Of Appointment)
    Private AppointmentListAll As New List(Of Appointment)
    Private AppointmentListDisplay As New List(Of Appointment)

    ''' <summary>
    ''' TitelX is the width of the left hour-label column. RasterWidth is the width of one day
    ''' column: with the portrait width of 480 and seven days it is (480 - 60) / 7 = 60 px.
    ''' </summary>
    Dim TitelX As Double = 60, RasterWidth As Double = (WidthCanvas - TitelX) / MainPage.DisplayDaysPerWeek


    ''' <summary>
    ''' StartVonDate is the first day of the shown week, at midnight. The searches, the filter, the
    ''' header and the title all start from it. DateMon is the date getMonday works from.
    ''' </summary>
    Dim StartVonDate As Date, DateMon As Date = Date.Today

    Dim gestCount As Integer

    ''' <summary>
    ''' Holds the continuation copy of an appointment that runs past midnight into the next day.
    ''' Both passes of Gridaufbau fill it for one appointment and clear it before the next.
    ''' </summary>
    Dim myAppointmentListDayNum2 As New List(Of Object)

    ''' <summary>
    ''' Number of hours between the display start and end; vertical fractions are computed as hours
    ''' / DisplayHours. For a start of 8 and an end of 20 it is 12.
    ''' </summary>
    Dim DisplayHours As Integer = CInt(MainPage.DisplayEnde - MainPage.DisplayStart)
    Dim curWeekNum As Integer
    ''' <summary>
    ''' Length in days of the appointment being examined, used by the all-day test in both passes of
    ''' Gridaufbau.
    ''' </summary>
    Dim diffAllDay As Double
    ''' <summary>
    ''' The page's one-second timer. It runs while the page is shown.
    ''' </summary>
    Dim tickTime1 As System.Windows.Threading.DispatcherTimer

#End Region


    ' Konstruktor
    Public Sub New()
        InitializeComponent()

        ' StartVonDate still holds its default value here. Gridaufbau computes the week number
        ' again for the real week before it writes the title.
        curWeekNum = getWeekNum(StartVonDate)


        Dim resourceManager As System.Resources.ResourceManager
        Dim VorText As String = "<"
        Dim ZurText As String = ">"
        Dim TodayText As String = "0"
        Dim SettingsText As String = "Settings"
        Dim SelectDateText As String = "Choose Date"

        ' The application bar texts come from the "JustMyDays" resources. The third button keeps
        ' "0" because no resource is read for it. Buttons and menu items are addressed by
        ' position, so this order must match the application bar's definition.
        resourceManager = New System.Resources.ResourceManager("JustMyDays", System.Reflection.Assembly.GetExecutingAssembly())
        VorText = resourceManager.GetString("VorString")
        ZurText = resourceManager.GetString("ZurueckString")
        SettingsText = resourceManager.GetString("SettingsString")
        SelectDateText = resourceManager.GetString("SelectDateString")
        CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = VorText
        CType(ApplicationBar.Buttons(1), ApplicationBarIconButton).Text = ZurText
        CType(ApplicationBar.Buttons(2), ApplicationBarIconButton).Text = TodayText
        CType(ApplicationBar.MenuItems(0), ApplicationBarMenuItem).Text = SettingsText
        CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = SelectDateText
        ' The border around the all-day list uses the same brush for its background and its edge;
        ' Gridaufbau shows or hides it.
        myBorder.Background = CType(Application.Current.Resources("WochenGrid"), System.Windows.Media.Brush)
        myBorder.BorderBrush = CType(Application.Current.Resources("WochenGrid"), System.Windows.Media.Brush)
        myBorder.BorderThickness = New Thickness(0.75)
        myBorder.Margin = New Thickness(0, 12, 6, 0)


        If DisplayHours < 1 Then
            DisplayHours = 1
        End If

        ' Draws the empty hour grid at construction, so the canvas is not blank before the first
        ' scan returns.
        Raster()

        DateMon = DateTime.Today


        ' Both steps yield the Monday of the current week. OnNavigatedTo derives the week from
        ' MainPage.curDate, which is set to today here.
        StartVonDate = getMonday()


        MainPage.curDate = DateTime.Today

        StartVonDate = scanWeekDay(MainPage.curDate)


    End Sub

    '*********************************************************************************************************************
    'Navigieren weg --> eine Kopie stoppen
    '*********************************************************************************************************************
    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)

        ' Stopping the timer keeps its title updates and five-minute rescans from running while
        ' another page is shown; OnNavigatedTo starts it again.
        If tickTime1 IsNot Nothing Then tickTime1.Stop()
        AppointmentListAll.Clear()


    End Sub

    '*********************************************************************************************************************
    'Start wenn Page angezeigt wird
    '*********************************************************************************************************************

    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)


        MainPage.BackFromSettings = True

        ' Old Timer versoin (WP7)
        ' Erstellen von Dispatcher Timer um nach mitternacht Neu zu laden

        ' The timer is created on the first visit and started again on each one.
        If tickTime1 Is Nothing Then
            tickTime1 = New System.Windows.Threading.DispatcherTimer()
            tickTime1.Interval = TimeSpan.FromSeconds(1)
            ' The handler is attached only when the timer is created, so each tick runs
            ' OnTimerTick once however often the page is visited.
            AddHandler tickTime1.Tick, AddressOf OnTimerTick
        End If
        tickTime1.Start()

        ' The week is taken from MainPage.curDate on every visit. The rescan ends in Gridaufbau
        ' through the search callback, so the page shows fresh data each time it appears.
        StartVonDate = scanWeekDay(MainPage.curDate)
        ScanAppointments(Nothing, Nothing)

    End Sub

    '*********************************************************************************************************************
    'Initial -->Raster aufbauen
    '*********************************************************************************************************************


    Public Sub Raster()

        ' Read again on every call so that changed display hours take effect. Gridaufbau turns a
        ' display end of 0 into 24 before it calls this.
        DisplayHours = CInt(MainPage.DisplayEnde - MainPage.DisplayStart)


        Dim x As Integer, y As Integer

        ' One vertical separator per day column at TitelX + x * RasterWidth. The upper half uses
        ' WeekRasterColor and the lower half WeekRasterColorHalf. No separator is drawn at the
        ' right edge of the last column.
        For x = 0 To MainPage.DisplayDaysPerWeek - 1

            ' Draw a vertical Line
            Dim vLine As New Line()
            With vLine
                .Stroke = CType(Application.Current.Resources("WeekRasterColor"), System.Windows.Media.Brush)
                .StrokeThickness = 0.5

                Dim p0 As New Point()
                p0.X = TitelX + (x * RasterWidth)
                p0.Y = 0
                Dim p1 As New Point()
                p1.X = TitelX + (x * RasterWidth)
                p1.Y = (ApptHeight / 2)


                .X1 = p0.X
                .Y1 = p0.Y
                .X2 = p1.X
                .Y2 = p1.Y
            End With

            ' Add to the canvas
            myCanvas.Children.Add(vLine)


            ' Draw a Half vertical Line
            Dim vHalfLine As New Line()
            With vHalfLine
                .Stroke = CType(Application.Current.Resources("WeekRasterColorHalf"), System.Windows.Media.Brush)
                .StrokeThickness = 0.5

                Dim p0 As New Point()
                p0.X = TitelX + (x * RasterWidth)
                p0.Y = ApptHeight / 2
                Dim p1 As New Point()
                p1.X = TitelX + (x * RasterWidth)
                p1.Y = ApptHeight


                .X1 = p0.X
                .Y1 = p0.Y
                .X2 = p1.X
                .Y2 = p1.Y
            End With

            ' Add to the canvas
            myCanvas.Children.Add(vHalfLine)

        Next


        ' The inclusive bound draws DisplayHours + 1 lines, so both the top and the bottom edge
        ' get one. With ApptHeight 1800 and 12 hours the lines are 150 px apart.
        For y = 0 To DisplayHours
            ' Draw a horizontal Line
            Dim hline As New Line()
            With hline
                .Stroke = CType(Application.Current.Resources("DayDiagramText"), System.Windows.Media.Brush)
                .StrokeThickness = 0.5

                Dim p0 As New Point()
                p0.X = 0
                p0.Y = y * ApptHeight / (DisplayHours)
                Dim p1 As New Point()
                p1.X = WidthCanvas
                p1.Y = y * ApptHeight / (DisplayHours)


                .X1 = p0.X
                .Y1 = p0.Y
                .X2 = p1.X
                .Y2 = p1.Y
            End With


            ' Add to the canvas
            myCanvas.Children.Add(hline)

            'Add Text
            Dim tb2 As New TextBlock()
            With tb2
                ' The label shows the hour number, and its top margin places it at the height of
                ' its line. For a display start of 8, y = 2 gives "10 Uhr" at 300 px when the
                ' lines are 150 px apart.
                .Text = (MainPage.DisplayStart + y).ToString + " Uhr"
                .Margin = New Thickness(3, y * ApptHeight / (DisplayHours), 0, 0)
                .TextAlignment = System.Windows.TextAlignment.Right
                .HorizontalAlignment = System.Windows.HorizontalAlignment.Right
            End With

            myCanvas.Children.Add(tb2)

        Next

    End Sub

    '*********************************************************************************************************************
    'Dummy Sub für List-Sort
    '*********************************************************************************************************************

    Private Shared Function CompareAppointment(ByVal x As Appointment, ByVal y As Appointment) As Integer
        ' Orders by start time, ascending. Gridaufbau sorts with this before laying out, because
        ' its overlap test only compares a start with the furthest end counted so far on that day.
        Return x.StartTime.CompareTo(y.StartTime)
    End Function

    '*********************************************************************************************************************
    'Anzeigen
    '*********************************************************************************************************************
    Public Sub Gridaufbau()

        ' Lays out the week in two passes over the sorted AppointmentListDisplay. The first pass
        ' only counts, per day, how many side-by-side columns the overlapping boxes need
        ' (myOverlap), and the column width for each day follows from that count. The second pass
        ' puts all-day and long entries into ListAllday. It draws timed entries as a box, a colour
        ' bar and a text, and shifts each box right by the column index found in myOverlap2.
        ' Vertical positions are fractions of the visible span: 0 is the display start and 1 the
        ' display end.
        Dim anzahlSingle As Appointment
        Dim i As Integer, OVerlap As Double

        Dim myInPageListDayNum As AppointmentCopy


        Dim Rc As New Rectangle

        Dim isAllDayEvent As Boolean = False, isLasting As Double
        Dim AppStartHour As Double


        Dim myDayNr As Integer = 0, myVis As Integer = 0
        Dim myOverlap As Integer(), myColorInteger As Integer = 0


        Dim AppDauer As Double
        Dim myDayWeekStart As Date
        Dim myDayWeekStartOA As Double
        Dim myStartPos As Double


        Dim AppWidth As Double = TitelX
        Dim myLeft As Double()


        Dim myOverlap2 As Integer()
        Dim myRasterMax As Double()


        Dim curDayRastertop As Double()
        Dim myRasterUnparallel As Double()
        Dim isPastEvent As Boolean

        Dim myBackColor As SolidColorBrush = Nothing


        ' The day-indexed arrays use slots 1 to 7; slot 0 stays unused.
        ReDim myLeft(7)
        ReDim myRasterUnparallel(7)
        ReDim curDayRastertop(7)

        isPastEvent = False
        myVis = 0

        ReDim myOverlap2(MainPage.DisplayDaysPerWeek)
        ReDim myRasterMax(7)


        AppointmentListDisplay.Sort(AddressOf CompareAppointment)


        Try
            myAppointmentListDayNum2.Clear()
        Catch
        End Try

        ' A display end of 0 means midnight, so 24 is used. This must happen before Raster below
        ' recomputes DisplayHours. Example: start 8 and end 0 give 16 hours.
        If MainPage.DisplayEnde = 0 Then
            MainPage.DisplayEnde = 24
        End If

        ' Redraws the day header for StartVonDate with the current RasterWidth.
        Titelupdate(0)


        myDayWeekStart = StartVonDate
        myDayWeekStartOA = myDayWeekStart.ToOADate

        ' curDayRastertop(d) is the OA date of the display start on day d of the week. OA dates
        ' count whole days, so adding 1 moves to the next day. Example: a display start of 8 gives
        ' Monday 08:00 for d = 1 and Tuesday 08:00 for d = 2. myRasterUnparallel holds the same
        ' values for the counting pass.
        curDayRastertop(1) = myDayWeekStart.AddHours(MainPage.DisplayStart).ToOADate
        myRasterUnparallel(1) = myDayWeekStart.AddHours(MainPage.DisplayStart).ToOADate


        For i = 2 To MainPage.DisplayDaysPerWeek
            curDayRastertop(i) = curDayRastertop(i - 1) + 1
            myRasterUnparallel(i) = myRasterUnparallel(i - 1) + 1
        Next


        ' curWeekNum is year * 100 + week, and Substring(4, 2) takes the two week digits. The
        ' seconds at the end change on each timer tick.
        curWeekNum = getWeekNum(StartVonDate)
        Page5Titel.Text = " - " & curWeekNum.ToString.Substring(4, 2) & " - " & StartVonDate.ToString("dd.MM.") & "-" & StartVonDate.AddDays(6).ToString("dd.MM.") & " - " & Date.Now.ToString("ss")

        ' Title colour: magenta when today lies in the shown week, LiHeaderBackground when the
        ' week is over, and LiColor when it is still ahead.
        If Date.Today.ToOADate >= StartVonDate.Date.ToOADate Then

            If Date.Today.ToOADate <= StartVonDate.Date.ToOADate + 6 Then
                Page5Titel.Foreground = MainPage.colormagenta
            Else
                Page5Titel.Foreground = CType(Application.Current.Resources("LiHeaderBackground"), System.Windows.Media.Brush)
            End If
        Else
            Page5Titel.Foreground = CType(Application.Current.Resources("LiColor"), System.Windows.Media.Brush)
        End If


        If AppointmentListDisplay.Count >= 0 Then

            'Kalender löschen bevor neu abgetragen wird
            myCanvas.Children.Clear()


            ' Clearing the canvas also removed the grid, so Raster draws it again first.
            ' Everything added afterwards lies above the grid lines.
            Raster()


            ' The canvas gets the same height that all boxes are sized against as fractions.
            myCanvas.Height = ApptHeight


            'Für gleiche Rastergrenzen
            Array.Clear(myRasterMax, 0, myRasterMax.Length)
            Array.Clear(myOverlap2, 0, myOverlap2.Length)
            'Für Überlappungsrechnung
            myOverlap = New Integer() {0, 0, 0, 0, 0, 0, 0, 0}


            ' First pass: it only counts and draws nothing. myOverlap(d) becomes 1 with the first
            ' box of day d and grows by one whenever a box starts before the furthest end counted
            ' so far. Example: 9-11 and then 10-12 give 2. A later 13-14 leaves it at 2, because
            ' the count never falls within a day.
            For Each anzahlSingle In AppointmentListDisplay


                myDayNr = 1

                ' Both values are days since the start of the week at midnight, not hours: 1.5
                ' means the second day at noon.
                AppStartHour = (anzahlSingle.StartTime.ToOADate - myDayWeekStartOA)
                isLasting = (anzahlSingle.EndTime.ToOADate - myDayWeekStartOA)


                'Overlap-Rechnung
                ' Appointments per Day in Array abtragen

                Select Case AppStartHour
                    ' Day number from that offset. A start before the week (a negative offset)
                    ' falls on day 1, and anything from the seventh day on falls on day 7.
                    ' Example: Wednesday 14:00 gives 2.58 and day 3.
                    Case Is < 1 : myDayNr = 1
                    Case Is < 2 : myDayNr = 2
                    Case Is < 3 : myDayNr = 3
                    Case Is < 4 : myDayNr = 4
                    Case Is < 5 : myDayNr = 5
                    Case Is < 6 : myDayNr = 6
                    Case Else : myDayNr = 7
                End Select

                'Haben wir Allday Event ?
                diffAllDay = (anzahlSingle.EndTime.ToOADate - anzahlSingle.StartTime.ToOADate)
                ' An entry counts as all-day when it is flagged so, when it crosses a midnight and
                ' ends later than two days after its start date, or when it lasts exactly one day
                ' starting at midnight. Example: Monday 10:00 to Wednesday 09:00 ends after
                ' Wednesday 00:00 and is listed. Monday 22:00 to Tuesday 02:00 stays a timed box.
                If anzahlSingle.IsAllDayEvent = True Or (anzahlSingle.StartTime < anzahlSingle.EndTime.Date And anzahlSingle.EndTime > anzahlSingle.StartTime.Date.AddDays(2)) Or (diffAllDay = 1 And anzahlSingle.StartTime.TimeOfDay.TotalMinutes = 0) Then
                    isAllDayEvent = True
                Else
                    isAllDayEvent = False
                End If

                myInPageListDayNum = New AppointmentCopy

                ' A timed entry that ends on the day after its start day gets a copy. The copy
                ' covers the following day from midnight to the real end and is tagged with the
                ' next day number. Example: Monday 22:00 to Tuesday 02:00 on day 1 yields a copy
                ' from Tuesday 00:00 to 02:00 with TagNr "2". The entry must also end at least one
                ' day after the week start, and either start after day 1 or last at most one day.
                If isLasting >= 1 Then
                    If isAllDayEvent = False AndAlso (myDayNr > 1 Or diffAllDay <= 1) Then
                        If anzahlSingle.StartTime < anzahlSingle.EndTime.Date And anzahlSingle.EndTime.Date = anzahlSingle.StartTime.Date.AddDays(1) Then
                            myInPageListDayNum.Subject = anzahlSingle.Subject
                            myInPageListDayNum.StartTime = anzahlSingle.StartTime.Date.AddDays(1)
                            myInPageListDayNum.EndTime = anzahlSingle.EndTime
                            myInPageListDayNum.TagNr = CStr(myDayNr + 1)
                            myInPageListDayNum.Appt = anzahlSingle
                            myAppointmentListDayNum2.Add(myInPageListDayNum)
                        End If
                    End If
                End If

                For Each myEntry As AppointmentCopy In myAppointmentListDayNum2

                    ' A copy that would fall on day 8, after the last column, is not counted.
                    If CDbl(myInPageListDayNum.TagNr) > 7 Then Continue For


                    ' Start and end become fractions of the visible span on the copy's day: days
                    ' since that day's display start, times 24, divided by DisplayHours. The start
                    ' is clamped at 0 and the end at 1.
                    myStartPos = myEntry.StartTime.ToOADate - myRasterUnparallel(CInt(myInPageListDayNum.TagNr))

                    myStartPos = (myStartPos * 24) / DisplayHours
                    If myStartPos < 0 Then myStartPos = 0

                    OVerlap = myEntry.EndTime.ToOADate - myRasterUnparallel(CInt(myInPageListDayNum.TagNr))
                    OVerlap = (OVerlap * 24) / DisplayHours

                    If OVerlap > 1 Then OVerlap = 1

                    AppDauer = OVerlap - myStartPos

                    ' The first box of a day opens the first column; a start before the furthest
                    ' end so far needs one more column.
                    If myRasterMax(CInt(myInPageListDayNum.TagNr)) = 0 Then
                        myOverlap(CInt(myInPageListDayNum.TagNr)) = 1
                    End If
                    If myStartPos < myRasterMax(CInt(myInPageListDayNum.TagNr)) Then
                        myOverlap(CInt(myInPageListDayNum.TagNr)) = myOverlap(CInt(myInPageListDayNum.TagNr)) + 1
                    End If


                    ' myRasterMax tracks the furthest end on each day, as a fraction, for the next
                    ' box's test.
                    If myRasterMax(CInt(myInPageListDayNum.TagNr)) < OVerlap Then
                        myRasterMax(CInt(myInPageListDayNum.TagNr)) = OVerlap

                    End If


                Next
                ' Copies are counted once, for the appointment that created them, as in the
                ' drawing pass.
                myAppointmentListDayNum2.Clear()

                ' The entry itself is counted on its start day with the same rules. All-day
                ' entries take no column, because they go to the list.
                If isAllDayEvent = False Then

                    ' Example with a display of 8 to 20: Tuesday 11:00 to 12:30 on day 2 starts
                    ' 0.125 days after Tuesday 08:00, so 0.125 * 24 / 12 = 0.25. Its end gives
                    ' 0.1875 * 24 / 12 = 0.375.
                    myStartPos = anzahlSingle.StartTime.ToOADate - myRasterUnparallel(myDayNr)

                    myStartPos = (myStartPos * 24) / DisplayHours
                    If myStartPos < 0 Then myStartPos = 0

                    OVerlap = anzahlSingle.EndTime.ToOADate - myRasterUnparallel(myDayNr)
                    OVerlap = (OVerlap * 24) / DisplayHours

                    If OVerlap > 1 Then OVerlap = 1

                    AppDauer = OVerlap - myStartPos

                    If myRasterMax(myDayNr) = 0 Then
                        myOverlap(myDayNr) = 1
                    End If
                    If myStartPos < myRasterMax(myDayNr) Then
                        myOverlap(myDayNr) = myOverlap(myDayNr) + 1
                    End If


                    If myRasterMax(myDayNr) < OVerlap Then
                        myRasterMax(myDayNr) = OVerlap

                    End If

                End If

            Next


            myAppointmentListDayNum2.Clear()
            For myDayNr = 1 To 7


                ' Each day column gets (WidthCanvas - TitelX) / DisplayDaysPerWeek, and that width
                ' is then split by the day's column count. Portrait with seven days: 60 px, or 30
                ' px on a day with two columns.
                myLeft(myDayNr) = (WidthCanvas - AppWidth)
                myLeft(myDayNr) = myLeft(myDayNr) / MainPage.DisplayDaysPerWeek
            Next


            For myDayNr = 1 To MainPage.DisplayDaysPerWeek
                If myOverlap(myDayNr) > 0 Then
                    myLeft(myDayNr) = myLeft(myDayNr) / myOverlap(myDayNr)
                End If
            Next


            ' Reset for the drawing pass. myRasterMax is rebuilt box by box. myOverlap2(d) counts
            ' how often a box on day d started before the furthest end, which gives the column a
            ' box is shifted into.
            Array.Clear(myRasterMax, 0, myRasterMax.Length)
            Array.Clear(myOverlap2, 0, myOverlap2.Length)


            ListAllday.Items.Clear()

            ' Osize is the full width of a day column and is used to find a day's left edge.
            ' myLeft is the narrower width of one overlap column.
            Dim Osize As Double = (WidthCanvas - AppWidth) / MainPage.DisplayDaysPerWeek
            myVis = 0

            ' Second pass: draws the entries in start order.
            For Each anzahlSingle In AppointmentListDisplay

                myDayNr = 1

                AppStartHour = (anzahlSingle.StartTime.ToOADate - myDayWeekStartOA)
                isLasting = (anzahlSingle.EndTime.ToOADate - myDayWeekStartOA)


                Select Case AppStartHour
                    Case Is < 1 : myDayNr = 1
                    Case Is < 2 : myDayNr = 2
                    Case Is < 3 : myDayNr = 3
                    Case Is < 4 : myDayNr = 4
                    Case Is < 5 : myDayNr = 5
                    Case Is < 6 : myDayNr = 6
                    Case Else : myDayNr = 7
                End Select

                ' myBackColor is reset for each appointment. If no account name matches, the
                ' standard week colour is used, as for unused account slots.
                If MainPage.AccountsFarbe = True Then
                    myBackColor = MainPage.colorWeekStandard
                    ' Accounts are matched by name in slots 1 to numAccounts, and the first
                    ' matching slot gives the colour.
                    For myAccountCount = 1 To MainPage.numAccounts
                        If anzahlSingle.Account.Name = MainPage.AccountName(myAccountCount) Then
                            myBackColor = MainPage.AccountColor(myAccountCount)
                            Exit For
                        End If

                    Next
                End If

                ' Entries that have ended are faded below: list items to 0.4, colour bars to 0.4
                ' and texts to 0.5.
                If anzahlSingle.EndTime < Date.Now Then
                    isPastEvent = True
                Else
                    isPastEvent = False
                End If


                ' This test must give the same answer as in the first pass, or the column counts
                ' and the drawing disagree.
                diffAllDay = (anzahlSingle.EndTime.ToOADate - anzahlSingle.StartTime.ToOADate)
                If anzahlSingle.IsAllDayEvent = True Or (anzahlSingle.StartTime < anzahlSingle.EndTime.Date And anzahlSingle.EndTime > anzahlSingle.StartTime.Date.AddDays(2)) Or (diffAllDay = 1 And anzahlSingle.StartTime.TimeOfDay.TotalMinutes = 0) Then
                    isAllDayEvent = True
                Else
                    isAllDayEvent = False
                End If

                ' All-day entries only count toward myVis and go into ListAllday; nothing is drawn
                ' on the canvas for them.
                If isAllDayEvent = True Then

                    myVis += 1

                    Dim txt As New TextBlock
                    Dim strSub As String
                    ' Private entries show "Private !" instead of their subject.
                    If anzahlSingle.IsPrivate = True Then
                        strSub = "Private !"
                    Else
                        strSub = anzahlSingle.Subject
                    End If
                    ' Entries ending more than two days after their start date show start and end
                    ' date with weekdays and get a round marker in the continuation colour. The
                    ' other all-day entries show only the start date and get a narrow outlined bar
                    ' in the full-day colour.
                    If (anzahlSingle.StartTime < anzahlSingle.EndTime.Date And anzahlSingle.EndTime > anzahlSingle.StartTime.Date.AddDays(2)) Then
                        txt.Text = anzahlSingle.StartTime.ToString("dd.MM") & " - " & anzahlSingle.StartTime.ToString("ddd") & " " & anzahlSingle.EndTime.ToString("dd.MM") & " - " & anzahlSingle.EndTime.ToString("ddd") & " " & strSub
                        txt.Foreground = MainPage.colorWeekFortsetzung

                        Dim item1 As New ListBoxItem()
                        Dim itemGrid As New Grid()
                        Dim row0 As New RowDefinition(), row1 As New RowDefinition()
                        Dim col0 As New ColumnDefinition(), col1 As New ColumnDefinition()
                        ' Column 0 is 30 px wide and holds the marker; the text sits in column 1.
                        col0.Width = New GridLength(30)
                        With itemGrid
                            .RowDefinitions.Add(row0)
                            .RowDefinitions.Add(row1)
                            .ColumnDefinitions.Add(col0)
                            .ColumnDefinitions.Add(col1)
                        End With
                        With txt
                            .SetValue(Grid.RowProperty, 0)
                            .SetValue(Grid.ColumnProperty, 1)
                            .TextWrapping = TextWrapping.Wrap
                        End With


                        Dim El As New Ellipse()
                        With El
                            .Height = 8
                            .Width = 8
                            .Margin = New Thickness(0, 9, 0, 0)
                            If MainPage.AccountsFarbe = True Then
                                .Stroke = myBackColor
                                .Fill = myBackColor
                            Else
                                .Stroke = MainPage.colorWeekFortsetzung
                                .Fill = MainPage.colorWeekFortsetzung
                            End If
                        End With


                        itemGrid.Children.Add(El)
                        itemGrid.Children.Add(txt)

                        item1.Content = itemGrid
                        ' The Tag carries the appointment, so SelectionChanged can open it.
                        item1.Tag = anzahlSingle
                        If isPastEvent = True Then
                            item1.Opacity = 0.4
                        End If
                        ListAllday.Items.Add(item1)

                    Else
                        txt.Text = anzahlSingle.StartTime.ToString("dd.MM") & " - " & anzahlSingle.StartTime.ToString("ddd") & " " & strSub
                        txt.Foreground = MainPage.colorWeekFullday

                        Dim item1 As New ListBoxItem()
                        Dim itemGrid As New Grid()
                        Dim row0 As New RowDefinition(), row1 As New RowDefinition()
                        Dim col0 As New ColumnDefinition(), col1 As New ColumnDefinition()
                        col0.Width = New GridLength(30)
                        With itemGrid
                            .RowDefinitions.Add(row0)
                            .RowDefinitions.Add(row1)
                            .ColumnDefinitions.Add(col0)
                            .ColumnDefinitions.Add(col1)
                        End With
                        With txt
                            .SetValue(Grid.RowProperty, 0)
                            .SetValue(Grid.ColumnProperty, 1)
                        End With


                        Dim El As New Rectangle()
                        With El
                            .Height = 14
                            .Width = 6
                            .Margin = New Thickness(0, 6, 0, 0)
                            .VerticalAlignment = System.Windows.VerticalAlignment.Top
                            .HorizontalAlignment = HorizontalAlignment.Center
                            If MainPage.AccountsFarbe = True Then
                                .Stroke = myBackColor
                            Else
                                .Stroke = MainPage.colorWeekFullday
                            End If
                        End With

                        itemGrid.Children.Add(El)
                        itemGrid.Children.Add(txt)

                        item1.Content = itemGrid
                        item1.Tag = anzahlSingle
                        If isPastEvent = True Then
                            item1.Opacity = 0.4
                        End If
                        ListAllday.Items.Add(item1)

                    End If

                Else

                    Dim myAppointmentListDayNum As New AppointmentCopy


                    ' Multibox if the Appointment starts in a day before or ends behind the last day.
                    If isAllDayEvent = False Then
                        ' This must create exactly the same continuation copies as the first pass. The
                        ' first pass sizes the column widths from those counts, and the drawing
                        ' here places boxes using those widths.
                        If myDayNr > 1 Or anzahlSingle.EndTime.ToOADate - anzahlSingle.StartTime.ToOADate <= 1 Then
                            If anzahlSingle.StartTime < anzahlSingle.EndTime.Date And anzahlSingle.EndTime.Date = anzahlSingle.StartTime.Date.AddDays(1) Then
                                myAppointmentListDayNum.Subject = anzahlSingle.Subject
                                myAppointmentListDayNum.StartTime = anzahlSingle.StartTime.Date.AddDays(1)
                                myAppointmentListDayNum.EndTime = anzahlSingle.EndTime
                                myAppointmentListDayNum.TagNr = CStr(myDayNr + 1)
                                myAppointmentListDayNum.Appt = anzahlSingle
                                myAppointmentListDayNum2.Add(myAppointmentListDayNum)
                            End If
                        End If
                    End If

                    ' If the copy ends before the display start of the entry's own day, the loop
                    ' stops and the entry itself is not drawn.
                    Dim skipAppointment As Boolean = False

                    For Each myInPageListDayNum In myAppointmentListDayNum2
                        ' Copies beyond the last shown day are left out.
                        If CDbl(myAppointmentListDayNum.TagNr) > MainPage.DisplayDaysPerWeek Then Continue For

                        If myInPageListDayNum.EndTime.ToOADate < curDayRastertop(myDayNr) Then
                            skipAppointment = True
                            Exit For
                        End If

                        Dim appLeft As Double
                        Dim appEnd As Double

                        ' Same fraction rule as in the first pass, measured from the display start
                        ' of the copy's day.
                        appLeft = myInPageListDayNum.StartTime.ToOADate - curDayRastertop(CInt(myAppointmentListDayNum.TagNr))
                        appEnd = myInPageListDayNum.EndTime.ToOADate - curDayRastertop(CInt(myAppointmentListDayNum.TagNr))

                        appLeft = (appLeft * 24) / DisplayHours
                        appEnd = (appEnd * 24) / DisplayHours

                        If appLeft < 0 Then appLeft = 0
                        If appEnd > 1 Then appEnd = 1

                        AppDauer = appEnd - appLeft

                        ' A copy that starts before the furthest end on its day moves one column
                        ' to the right. This count rises before the visibility checks, so even a
                        ' copy that is not drawn shifts later boxes.
                        If appLeft < myRasterMax(CInt(myAppointmentListDayNum.TagNr)) Then
                            myOverlap2(CInt(myAppointmentListDayNum.TagNr)) = myOverlap2(CInt(myAppointmentListDayNum.TagNr)) + 1
                        End If

                        ' Copies lying wholly below or above the visible span are not drawn.
                        If appEnd <= 0 Then Continue For

                        If appLeft >= 1 Then Continue For

                        Dim RcM2 As New Rectangle
                        With RcM2
                            ' The box's left edge is TitelX, plus (day - 1) full day widths, plus
                            ' the column index times the column width. Example in portrait with
                            ' two columns: day 3, column 1 gives 60 + 2 * 60 + 1 * 30 = 210 px.
                            .Height = AppDauer * ApptHeight
                            .Width = myLeft(CInt(myAppointmentListDayNum.TagNr))
                            .Margin = New Thickness(AppWidth + ((CDbl(myAppointmentListDayNum.TagNr) - 1) * Osize) + (myOverlap2(CInt(myAppointmentListDayNum.TagNr)) * myLeft(CInt(myAppointmentListDayNum.TagNr))), (ApptHeight * appLeft), 0, 0)
                            ' Outline and fill use the account colour when account colours are on
                            ' and theme resources otherwise. Without AppRahmenFill the box is
                            ' filled black or white according to MainPage.curTheme.
                            If MainPage.AccountsFarbe = False Then
                                .Stroke = CType(Application.Current.Resources("APPColor"), System.Windows.Media.Brush)
                            Else
                                .Stroke = myBackColor
                            End If
                            .StrokeThickness = 1

                            If MainPage.AccountsFarbe = False Then
                                If MainPage.AppRahmenFill = True Then
                                    .Fill = CType(Application.Current.Resources("WeekDayColorLinesFill"), System.Windows.Media.Brush)
                                Else
                                    If MainPage.curTheme = True Then
                                        .Fill = MainPage.Black
                                    Else
                                        .Fill = MainPage.White
                                    End If
                                End If
                            Else
                                If MainPage.AppRahmenFill = True Then
                                    .Fill = myBackColor
                                Else
                                    If MainPage.curTheme = True Then
                                        .Fill = MainPage.Black
                                    Else
                                        .Fill = MainPage.White
                                    End If
                                End If
                            End If
                        End With

                        ' The box keeps full opacity in every branch; only the bar and the text
                        ' are faded for entries that have ended.
                        If isPastEvent = True Then
                            RcM2.Opacity = 1
                        ElseIf MainPage.AppRahmenFill = True Then
                            RcM2.Opacity = 1
                        Else
                            RcM2.Opacity = 1
                        End If

                        ' The Tag holds the original appointment, so tapping a continuation box
                        ' opens the full entry.
                        RcM2.Tag = myInPageListDayNum.Appt

                        AddHandler RcM2.Tap, AddressOf Text_Click

                        myCanvas.Children.Add(RcM2)

                        Dim RcFarbe As New Rectangle

                        With RcFarbe

                            If MainPage.AccountsFarbe = False Then
                                .Fill = CType(Application.Current.Resources("WochenInvertColor"), System.Windows.Media.Brush)
                            Else
                                .Fill = myBackColor
                            End If
                            .Height = AppDauer * ApptHeight
                            .Width = 5
                            .Margin = New Thickness(AppWidth + 1 + ((CDbl(myAppointmentListDayNum.TagNr) - 1) * Osize) + (myOverlap2(CInt(myAppointmentListDayNum.TagNr)) * myLeft(CInt(myAppointmentListDayNum.TagNr))), (ApptHeight * appLeft), 0, 0)

                            .StrokeThickness = 3
                        End With

                        If isPastEvent = True Then
                            RcFarbe.Opacity = 0.4
                        End If

                        myCanvas.Children.Add(RcFarbe)


                        Dim dtm2 As New DynamicTextBlock

                        With dtm2
                            Dim appWeekSubj As String = Nothing

                            ' The copy's text is its subject in every branch, or "Private !" for
                            ' private entries.
                            If anzahlSingle.IsPrivate = True Then
                                appWeekSubj = "Private !"
                            Else
                                Dim myAppDuration As Integer
                                myAppDuration = CInt(myInPageListDayNum.EndTime.ToOADate - myInPageListDayNum.StartTime.ToOADate)
                                If myOverlap(CInt(myAppointmentListDayNum.TagNr)) <= 2 Then
                                    If myAppDuration < 1 Then
                                        If offset = 1 Then
                                            appWeekSubj = myInPageListDayNum.Subject
                                        Else
                                            appWeekSubj = myInPageListDayNum.Subject
                                        End If
                                    Else
                                        appWeekSubj = myInPageListDayNum.Subject
                                    End If
                                Else
                                    appWeekSubj = myInPageListDayNum.Subject
                                End If

                            End If


                            .HorizontalContentAlignment = HorizontalAlignment.Left
                            .VerticalContentAlignment = VerticalAlignment.Top

                            .Text = appWeekSubj
                            .FontSize = MainPage.Weekfontsize
                            If MainPage.AppRahmenFill = True Then
                                .Foreground = CType(Application.Current.Resources("WeekDayColorLines"), System.Windows.Media.Brush)
                            Else
                                .Foreground = CType(Application.Current.Resources("WeekDayColorLinesFill"), System.Windows.Media.Brush)
                            End If
                            .Foreground = CType(Application.Current.Resources("WeekDayColorLinesFill"), System.Windows.Media.Brush)

                            .TextWrapping = TextWrapping.Wrap

                            .Height = AppDauer * ApptHeight
                            .Width = myLeft(CInt(myAppointmentListDayNum.TagNr)) - 7

                            .Margin = New Thickness(7 + AppWidth + ((CDbl(myAppointmentListDayNum.TagNr) - 1) * Osize) + (myOverlap2(CInt(myAppointmentListDayNum.TagNr)) * myLeft(CInt(myAppointmentListDayNum.TagNr))), (ApptHeight * appLeft), 0, 0)
                            ' With account colours on, each entry of MainPage.WortListe whose text
                            ' occurs in the subject sets the foreground, so the last match in the
                            ' list wins. An exception falls back to wortfarbenNormal.
                            If MainPage.AccountsFarbe = True Then
                                Try
                                    For Each ci As ColorItem In MainPage.WortListe
                                        If dtm2.Text.Contains(ci.Text) Then

                                            .Foreground = ci.Color

                                        End If
                                    Next
                                Catch
                                    .Foreground = CType(Application.Current.Resources("wortfarbenNormal"), System.Windows.Media.Brush)
                                End Try
                            Else
                                .Foreground = CType(Application.Current.Resources("wortfarbenNormal"), System.Windows.Media.Brush)
                            End If

                        End With

                        dtm2.Tag = myInPageListDayNum.Appt

                        AddHandler dtm2.Tap, AddressOf Text_Click

                        If isPastEvent Then
                            dtm2.Opacity = 0.5
                        End If

                        myCanvas.Children.Add(dtm2)


                        ' Records the copy's end so that later boxes on that day are tested
                        ' against it.
                        If myRasterMax(CInt(myAppointmentListDayNum.TagNr)) < appEnd Then
                            myRasterMax(CInt(myAppointmentListDayNum.TagNr)) = appEnd
                        End If

                    Next

                    ' Cleared so the next entry starts without this copy.
                    myAppointmentListDayNum2.Clear()

                    If skipAppointment Then Continue For


                    ' Draw the Appointment


                    If anzahlSingle.EndTime.ToOADate < curDayRastertop(myDayNr) Then Continue For


                    ' Fractions of the visible span on the start day. With a display of 8 to 20,
                    ' Tuesday 11:00 to 12:30 gives 0.25 and 0.375. That is a box 225 px tall at
                    ' 450 px when ApptHeight is 1800.
                    AppStartHour = anzahlSingle.StartTime.ToOADate - curDayRastertop(myDayNr)
                    isLasting = anzahlSingle.EndTime.ToOADate - curDayRastertop(myDayNr)

                    AppStartHour = (AppStartHour * 24) / DisplayHours
                    isLasting = (isLasting * 24) / DisplayHours


                    ' Entries ending at or before the display start, or starting at or after the
                    ' display end, are skipped; the rest are clipped to the range 0 to 1. Example:
                    ' 06:00 to 09:00 with a start of 8 is drawn from 0 to one twelfth.
                    If isLasting <= 0 Then Continue For
                    If AppStartHour >= 1 Then Continue For

                    If AppStartHour < 0 Then AppStartHour = 0
                    If isLasting > 1 Then isLasting = 1


                    AppDauer = isLasting - AppStartHour


                    ' Same column shift as for copies: a start before the furthest end so far on
                    ' this day moves the box one column right. Example: 9-11 is drawn in column 0,
                    ' then 10-12 in column 1.
                    If AppStartHour < myRasterMax(myDayNr) Then
                        myOverlap2(myDayNr) = myOverlap2(myDayNr) + 1
                    End If


                    Dim Rc2 As New Rectangle
                    With Rc2
                        .Height = AppDauer * ApptHeight
                        .Width = myLeft(myDayNr)
                        .Margin = New Thickness(AppWidth + ((myDayNr - 1) * Osize) + (myOverlap2(myDayNr) * myLeft(myDayNr)), ApptHeight * AppStartHour, 0, 0)
                        If MainPage.AccountsFarbe = False Then
                            .Stroke = CType(Application.Current.Resources("APPColor"), System.Windows.Media.Brush)
                        Else
                            .Stroke = myBackColor
                        End If
                        .StrokeThickness = 1

                        If MainPage.AccountsFarbe = False Then
                            If MainPage.AppRahmenFill = True Then
                                .Fill = CType(Application.Current.Resources("WeekDayColorLinesFill"), System.Windows.Media.Brush)
                            Else
                                If MainPage.curTheme = True Then
                                    .Fill = MainPage.Black
                                Else
                                    .Fill = MainPage.White
                                End If
                            End If
                        Else
                            If MainPage.AppRahmenFill = True Then
                                .Fill = myBackColor
                            Else
                                If MainPage.curTheme = True Then
                                    .Fill = MainPage.Black
                                Else
                                    .Fill = MainPage.White
                                End If
                            End If
                        End If
                    End With

                    If isPastEvent = True Then
                        Rc2.Opacity = 1
                    ElseIf MainPage.AppRahmenFill = True Then
                        Rc2.Opacity = 1
                    Else
                        Rc2.Opacity = 1
                    End If
                    ' The appointment goes into the Tag so that Text_Click can hand it on.
                    Rc2.Tag = anzahlSingle

                    AddHandler Rc2.Tap, AddressOf Text_Click


                    myCanvas.Children.Add(Rc2)


                    '*** Balken links
                    Dim Rc3 As New Rectangle
                    ' The 5 px bar on the box's left edge shows the account colour, or
                    ' WochenInvertColor when account colours are off.
                    With Rc3
                        If MainPage.AccountsFarbe = False Then
                            .Fill = CType(Application.Current.Resources("WochenInvertColor"), System.Windows.Media.Brush)
                        Else
                            .Fill = myBackColor
                        End If
                        .Height = (AppDauer * ApptHeight)
                        .Width = 5
                        ' The 5 px colour bar sits 1 px inside the box's left edge. The text
                        ' below starts 7 px in and is 7 px narrower, so it clears the bar.
                        .Margin = New Thickness(AppWidth + 1 + ((myDayNr - 1) * Osize) + (myOverlap2(myDayNr) * myLeft(myDayNr)), ApptHeight * AppStartHour, 0, 0)

                        .StrokeThickness = 3
                    End With


                    If isPastEvent = True Then
                        Rc3.Opacity = 0.4
                    End If

                    myCanvas.Children.Add(Rc3)


                    '**** TextBlock anzeigen
                    Dim tb2 As New DynamicTextBlock

                    With tb2

                        Dim appWeekSubj As String = Nothing

                        If anzahlSingle.IsPrivate = True Then
                            appWeekSubj = "Private !"
                        Else
                            Dim myAppLenght As Integer
                            ' Calendar days between the start and end dates. An entry that starts
                            ' and ends on the same date gets its start date on a line above the
                            ' subject, but only in landscape and on a day with at most two
                            ' columns.
                            myAppLenght = (anzahlSingle.EndTime.Date - anzahlSingle.StartTime.Date).Days
                            If myOverlap(myDayNr) <= 2 Then
                                Select Case myAppLenght
                                    Case Is < 1
                                        If offset = 1 Then
                                            appWeekSubj = anzahlSingle.StartTime.ToString("yyyy/MM/d")
                                            appWeekSubj = appWeekSubj & Chr(13) & Chr(10) & anzahlSingle.Subject
                                        Else
                                            appWeekSubj = anzahlSingle.Subject
                                        End If
                                    Case Else

                                        appWeekSubj = anzahlSingle.Subject

                                End Select
                            Else
                                appWeekSubj = anzahlSingle.Subject
                            End If
                        End If

                        .HorizontalContentAlignment = HorizontalAlignment.Left
                        .VerticalContentAlignment = VerticalAlignment.Top

                        .Text = appWeekSubj
                        .FontSize = MainPage.Weekfontsize
                        If MainPage.AppRahmenFill = True Then
                            .Foreground = CType(Application.Current.Resources("WeekDayColorLines"), System.Windows.Media.Brush)
                        Else
                            .Foreground = CType(Application.Current.Resources("WeekDayColorLinesFill"), System.Windows.Media.Brush)
                        End If
                        .TextWrapping = TextWrapping.Wrap

                        .Height = AppDauer * ApptHeight
                        .Width = myLeft(myDayNr) - 7
                        .Margin = New Thickness(7 + AppWidth + ((myDayNr - 1) * Osize) + (myOverlap2(myDayNr) * myLeft(myDayNr)), ApptHeight * AppStartHour, 0, 0)
                        ' Same keyword colouring as for continuation texts: the last matching
                        ' WortListe entry sets the colour.
                        If MainPage.AccountsFarbe = True Then
                            Try
                                For Each ci As ColorItem In MainPage.WortListe
                                    If tb2.Text.Contains(ci.Text) Then
                                        .Foreground = ci.Color
                                    End If
                                Next
                            Catch
                                .Foreground = CType(Application.Current.Resources("wortfarbenNormal"), System.Windows.Media.Brush)
                            End Try
                        Else
                            .Foreground = CType(Application.Current.Resources("wortfarbenNormal"), System.Windows.Media.Brush)
                        End If

                    End With

                    tb2.Tag = anzahlSingle
                    If isPastEvent Then
                        tb2.Opacity = 0.5
                    End If

                    AddHandler tb2.Tap, AddressOf Text_Click


                    myCanvas.Children.Add(tb2)

                    ' Records this box's end for the next entries of the day.
                    If myRasterMax(myDayNr) < isLasting Then
                        myRasterMax(myDayNr) = isLasting
                    End If

                End If

            Next

            myCanvas.VerticalAlignment = VerticalAlignment.Center


            ' myVis counts the listed all-day entries. In portrait the list gets 30 px per entry
            ' up to 90 px, and its grid row gets 20 px more up to 110. Example: two entries give
            ' 60 and 80, and four give 90 and 110. In landscape the border is hidden and the row
            ' gets height 0.
            If myVis > 0 Then
                ' Listbox Visible
                ListAllday.Visibility = System.Windows.Visibility.Visible
                myBorder.Visibility = System.Windows.Visibility.Visible
                LayoutRoot.Visibility = System.Windows.Visibility.Visible


                If offset = 0 Then
                    ListAllday.Height = (myVis * 30)
                    If ListAllday.Height > 90 Then
                        ListAllday.Height = 90
                    End If
                Else
                    myBorder.Visibility = System.Windows.Visibility.Collapsed
                End If

                Dim rowHeight As Double
                If offset = 0 Then
                    rowHeight = (myVis * 30) + 20
                    If rowHeight > 110 Then
                        rowHeight = 110
                    End If
                Else
                    rowHeight = 0
                End If
                LayoutRoot.RowDefinitions(1).Height = New GridLength(rowHeight)


            Else
                ' Without all-day entries the list is hidden and its row shrinks to 10 px.
                ListAllday.Visibility = System.Windows.Visibility.Collapsed
                LayoutRoot.RowDefinitions(1).Height = New GridLength(10)
            End If
        End If
    End Sub

    '*********************************************************************************************************************
    'Events von Picheln und Drag auf der Canvas behandeln
    '*********************************************************************************************************************
    Public Sub Text_Click(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs)


        ' Boxes and texts both carry the appointment in their Tag. The first cast succeeds for
        ' texts; for a rectangle it throws, and the handler reads the Tag from the rectangle
        ' instead. The chosen appointment is stored in MainPage.ListApp before the details page
        ' opens.
        Try
            ' DynamicTextBlock zu sender casten
            Dim clickedElement As DynamicTextBlock = DirectCast(sender, DynamicTextBlock)
            MainPage.ListApp = DirectCast(clickedElement.Tag, Appointment)

        Catch ex As Exception
            ' AppointmentsCanvas zu sender casten
            Dim aCanvas As Rectangle = DirectCast(sender, Rectangle)
            MainPage.ListApp = DirectCast(aCanvas.Tag, Appointment)
        End Try


        Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml", UriKind.Relative))

    End Sub

    '*********************************************************************************************************************
    'Selektion eines already Appointment
    '*********************************************************************************************************************
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles ListAllday.SelectionChanged

        Dim item As ListBoxItem
        MainPage.mySelectedItemIndex = -1


        ' Get the listbox from the sender parameter
        Dim listBox As System.Windows.Controls.ListBox = TryCast(sender, System.Windows.Controls.ListBox)

        ' When nothing is selected, for example after the list has been cleared, the handler
        ' returns without navigating.
        If (listBox.SelectedItem Is Nothing) Then
            Return
        End If

        item = DirectCast(listBox.SelectedItem, System.Windows.Controls.ListBoxItem)
        ' The item's Tag is the appointment that Gridaufbau stored in it.
        Dim z As Appointment = DirectCast(item.Tag, Appointment)
        MainPage.ListApp = z

        Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml", UriKind.Relative))

    End Sub
    '*********************************************************************************************************************
    'Event bei OrientationChanged   
    '*********************************************************************************************************************
    Private Sub PhoneApplicationPage_OrientationChanged(ByVal sender As Object, ByVal e As OrientationChangedEventArgs) Handles Me.OrientationChanged
        ' if the orientation switches to portrait, adjust canvas
        If (e.Orientation And PageOrientation.Portrait) = PageOrientation.Portrait Then
            ' Portrait sets the canvas back to ApptWidthColum, so day columns are 60 px again with
            ' seven days.
            offset = 0

            WeekWidth = 768.0
            WidthCanvas = ApptWidthColum
            RasterWidth = (WidthCanvas - TitelX) / MainPage.DisplayDaysPerWeek

            myScrollViewer.Width = 480
            ListAllday.Width = (WidthCanvas - 10)

            CanvasResize()
            Gridaufbau()

        Else
            offset = 1

            ' Landscape widens the canvas to 728 px, giving day columns of (728 - 60) / 7 ≈ 95.4
            ' px. offset 1 switches Gridaufbau and CanvasResize to their landscape rules.
            WidthCanvas = 728.0
            RasterWidth = (WidthCanvas - TitelX) / MainPage.DisplayDaysPerWeek

            myScrollViewer.Width = WidthCanvas
            ListAllday.Width = WidthCanvas
            myCanvas.Width = WidthCanvas

            CanvasResize()
            Gridaufbau()
        End If
    End Sub
    '*********************************************************************************************************************
    'Timer Funktion
    '*********************************************************************************************************************
    Public Sub OnTimerTick()

        ' The week digits need curWeekNum to have at least six digits. Otherwise Substring throws,
        ' and the title is written without the week number.
        Try
            'Markierung für kommenden Tag !
            Page5Titel.Text = " - " & curWeekNum.ToString.Substring(4, 2) & " - " & StartVonDate.ToString("dd.MM.") & "-" & StartVonDate.AddDays(6).ToString("dd.MM.") & " - " & Date.Now.ToString("ss")

        Catch
            Page5Titel.Text = StartVonDate.ToString("dd.MM.") & "-" & StartVonDate.AddDays(6).ToString("dd.MM.") & " - " & Date.Now.ToString("ss")
        End Try

        ' Checked again each second, so the colour changes when today moves into or out of the
        ' shown week.
        If Date.Today.ToOADate >= StartVonDate.Date.ToOADate Then

            If Date.Today.ToOADate <= StartVonDate.Date.ToOADate + 6 Then
                Page5Titel.Foreground = MainPage.colormagenta
            Else
                Page5Titel.Foreground = CType(Application.Current.Resources("LiHeaderBackground"), System.Windows.Media.Brush)
            End If
        Else
            Page5Titel.Foreground = CType(Application.Current.Resources("LiColor"), System.Windows.Media.Brush)
        End If

        ' A rescan runs at second 1 of every fifth minute, for example at 10:15:01. With
        ' one-second ticks this normally matches one tick in those five minutes.
        If (Date.Now.Minute Mod 5 = 0) Then
            If Date.Now.Second = 1 Then
                ScanAppointments(Nothing, Nothing)

            End If
        End If

    End Sub

    '*********************************************************************************************************************
    'StartWochenDate holen
    '*********************************************************************************************************************
    Private Function getMonday() As Date
        ' Monday of the week containing DateMon. DayOfWeek counts Sunday as 0, so a Sunday goes
        ' back six days and every other day goes back DayOfWeek - 1 days; a Wednesday (3) moves
        ' back two.
        If DateMon.DayOfWeek = DayOfWeek.Sunday Then
            getMonday = DateMon.AddDays(-6)
        Else
            getMonday = DateMon.AddDays((0 - DateMon.DayOfWeek) + 1)
        End If
    End Function


    ''' <summary>
    ''' Same rule for any date. The time of day of the argument is kept in the result.
    ''' </summary>
    Private Function scanWeekDay(dateDay As Date) As Date
        If dateDay.DayOfWeek = DayOfWeek.Sunday Then
            scanWeekDay = dateDay.AddDays(-6)
        Else
            scanWeekDay = dateDay.AddDays((0 - dateDay.DayOfWeek) + 1)
        End If

    End Function

    '*********************************************************************************************************************
    'Alle Apppointments der EndDay Woche aus Liste löschen
    '*********************************************************************************************************************
    Private Sub TreeCleaner()

        Dim EndDatum As Date
        Dim StartDatum As Date

        ' The window runs from StartVonDate for DisplayDaysPerWeek days, the same range the
        ' searches used.
        StartDatum = StartVonDate
        EndDatum = StartDatum.AddDays(MainPage.DisplayDaysPerWeek)

        AppointmentListDisplay.Clear()

        For Each myDelappointment As Appointment In AppointmentListSingle
            ' Add Events within the StartVonDate and StartVonDate + DisplayDaysPerWeek

            Try
                ' And binds tighter than Or, so an entry is kept when it lies inside the window,
                ' runs across its end, runs across its start, or covers it entirely. Example:
                ' Sunday 23:00 to Monday 01:00 across the week start passes the third test. An
                ' exception for a single entry is ignored, and the loop goes on with the next.
                If (myDelappointment.StartTime >= StartDatum) And (myDelappointment.EndTime <= EndDatum) Or (myDelappointment.StartTime <= EndDatum) And (myDelappointment.EndTime >= EndDatum) Or (myDelappointment.StartTime <= StartDatum) And (myDelappointment.EndTime > StartDatum) Or (myDelappointment.StartTime <= StartDatum) And (myDelappointment.EndTime >= EndDatum) Then

                    AppointmentListDisplay.Add(myDelappointment)
                End If
            Catch
            End Try
        Next
    End Sub



    '*********************************************************************************************************************
    'Die Scan Operation auf dem Kalender durchführen
    '*********************************************************************************************************************
    Private Sub ScanAppointments(ByVal sender As Object, ByVal e As EventArgs)

        ' One Appointments object serves all searches, and its SearchCompleted handler receives
        ' every reply.
        Dim myScanAppointments As New Appointments()
        AddHandler myScanAppointments.SearchCompleted, AddressOf ScanAppointmentsCompleted

        Dim enddt As Date
        Dim myAccountCount As Integer
        Dim MaxAppointment As Integer = 500

        ' Resetting the reply counters and the lists starts a new scan, so replies for this week
        ' are counted afresh.
        Array.Clear(myAppointmentcount, 0, myAppointmentcount.Length)

        AppointmentListAll.Clear()
        AppointmentListSingle.Clear()
        AppointmentListDisplay.Clear()


        Dim startdt As Date = StartVonDate
        enddt = startdt.AddDays(MainPage.DisplayDaysPerWeek)

        myAccountCount = 0
        ' The accounts are read from a separate Appointments instance. Each search's state is the
        ' account name followed by its running number, for example the name plus "2" for the
        ' second account, and the callback matches this string against MainPage.Kalendername. Each
        ' search returns at most 500 entries.
        For Each MyAcc As Account In New Appointments().Accounts

            myAccountCount += 1

            myScanAppointments.SearchAsync(startdt, enddt, MaxAppointment, MyAcc, MyAcc.Name.ToString + myAccountCount.ToString)

        Next


    End Sub

    '*********************************************************************************************************************
    'CallBack vom Kalender empfangen , Einträge auf gewünschte Tage analysieren
    '*********************************************************************************************************************
    Private Sub ScanAppointmentsCompleted(ByVal sender As Object, ByVal e As AppointmentsSearchEventArgs)
        ' The state is the string that was passed to SearchAsync.
        Dim SS As String = CStr(e.State)
        Dim curAppointment As Appointment
        Dim anzahlSingle As Appointment
        Dim myAccountCount As Integer

        ' A reply for another week belongs to an earlier scan and is ignored.
        If e.StartTimeInclusive <> StartVonDate Then Exit Sub

        ' Es können mehrere Termin-Tagesgruppen gleichzeitig abgelesen werden
        ' dazu wird am Ende geprüft, ob ALLE Gruppen abgearbeitet sind (scannedAccounts).

        For z = 1 To MainPage.numAccounts
            ' Finds the slot whose Kalendername equals the state; if none matches, myAccountCount
            ' stays 0.
            If String.Equals(SS, MainPage.Kalendername(z)) Then
                myAccountCount = z
            End If
        Next

        'Check if a Account is Identified
        Dim iaCount As Integer = 0
        ' When no calendar is switched on, the first one is switched on, so the entries of at
        ' least one account are shown.
        For ia = 1 To MainPage.numAccounts
            If MainPage.Kalender(ia) = True Then
                iaCount = iaCount + 1
            End If
        Next

        If iaCount = 0 Then
            MainPage.Kalender(1) = True
            iaCount = 1
        End If

        ' Results are taken only from a switched-on account, and only on its first reply. The
        ' first counted reply of a scan empties AppointmentListAll. Other replies are counted, but
        ' their entries are dropped.
        If MainPage.Kalender(myAccountCount) = True And myAppointmentcount(myAccountCount) = 0 Then
            myAppointmentcount(myAccountCount) = myAppointmentcount(myAccountCount) + 1
            scannedAccounts = 0
            For k = 1 To MainPage.numAccounts
                If myAppointmentcount(k) > 0 Then scannedAccounts = scannedAccounts + 1
            Next
            If scannedAccounts = 1 Then AppointmentListAll.Clear()
            Try
                For Each curAppointment In e.Results
                    AppointmentListAll.Add(curAppointment)
                Next

            Catch ex As Exception

                MessageBox.Show("Load Error")

            End Try
        Else
            myAppointmentcount(myAccountCount) = myAppointmentcount(myAccountCount) + 1
            scannedAccounts = 0
            For k = 1 To MainPage.numAccounts
                If myAppointmentcount(k) > 0 Then scannedAccounts = scannedAccounts + 1
            Next
        End If


        ' Drawing waits until as many accounts have replied as MainPage.numAccounts reports.
        ' Example: with three accounts the first two replies only collect entries, and the third
        ' triggers TreeCleaner and Gridaufbau. A later repeated reply passes this test again and
        ' redraws.
        If (scannedAccounts >= MainPage.numAccounts) Then
            ' Im AppointmentListSingle alle gelesenen Termine ablegen  

            AppointmentListSingle.Clear()
            For Each anzahlSingle In AppointmentListAll
                AppointmentListSingle.Add(anzahlSingle)
            Next


            ' Delete entries not in the Appointmentperiode and Create the AppointmentListDisplay
            TreeCleaner()


            Gridaufbau()


        End If

    End Sub
    '*********************************************************************************************************************
    'Woche weiterschalten und Appointments neu scannen
    '*********************************************************************************************************************
    Private Sub Vor_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' In the trial the purchase page is opened, but the week still advances and a scan starts.
        If App.IsTrial Then
            Me.NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))

        End If

        ' Moving StartVonDate by seven days keeps it on a Monday. Replies for the old week are
        ' then ignored by the date check in ScanAppointmentsCompleted.
        StartVonDate = StartVonDate.AddDays(7)
        ScanAppointments(Nothing, Nothing)

    End Sub
    '*********************************************************************************************************************
    'Woche zurückschalten und Appointments neu scannen
    '*********************************************************************************************************************
    Private Sub Zurueck_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Moves back one week and scans it.
        StartVonDate = StartVonDate.AddDays(-7)
        ScanAppointments(Nothing, Nothing)

    End Sub
    '*********************************************************************************************************************
    'Datumsauswahl aufrufen
    '*********************************************************************************************************************

    Private Sub SelectDate_Click(ByVal sender As Object, ByVal e As EventArgs)
        If App.IsTrial Then
            Me.NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))

        End If

        ' MainPage.curDate is set to now before the date picker opens. OnNavigatedTo builds the
        ' week from curDate when this page is shown again.
        MainPage.curDate = Date.Now()


        Me.NavigationService.Navigate(New Uri("/DatePickerPage.xaml", UriKind.Relative))

    End Sub
    '*********************************************************************************************************************
    ' Titel Rastr aufbauen
    '*********************************************************************************************************************

    Public Sub Titelupdate(Offset As Double)
        ' Day labels start right of the hour column. The header uses the same RasterWidth as the
        ' grid, so the header lines and the grid lines match.
        Dim myLeft As Double = TitelX

        ' Delete old Entries
        TitelCanvas.Children.Clear()

        'Snippet einsetzen for Day
        Dim k As Integer
        For k = 0 To MainPage.DisplayDaysPerWeek - 1

            ' Draw a vertical Line
            Dim vLine As New Line()
            TitelCanvas.Children.Add(vLine)
            With vLine
                Dim p0 As New Point()
                p0.X = myLeft + (k * RasterWidth)
                p0.Y = 0
                Dim p1 As New Point()
                p1.X = myLeft + (k * RasterWidth)
                ' The day header row is 24 px high. The horizontal line below marks its bottom.
                p1.Y = 24


                .X1 = p0.X
                .Y1 = p0.Y
                .X2 = p1.X
                .Y2 = p1.Y
                .Stroke = CType(Application.Current.Resources("WeekRasterColor"), System.Windows.Media.Brush)
                .StrokeThickness = 0.75
            End With

        Next

        Dim HLine As New Line()

        With HLine

            .Stroke = CType(Application.Current.Resources("WeekRasterColor"), System.Windows.Media.Brush)
            .StrokeThickness = 0.75
            Dim p0 As New Point()
            p0.X = 0
            p0.Y = 24
            Dim p1 As New Point()
            p1.X = WidthCanvas
            p1.Y = 24


            .X1 = p0.X
            .Y1 = p0.Y
            .X2 = p1.X
            .Y2 = p1.Y

        End With

        TitelCanvas.Children.Add(HLine)


        ' Each day gets a Border one column wide holding a centred date text, and both carry the
        ' day's date in their Tag.
        For k = 1 To MainPage.DisplayDaysPerWeek


            Dim tt As New Border()
            With tt
                .Tag = StartVonDate.AddDays(k - 1)
                .Margin = New Thickness(myLeft + ((k - 1) * RasterWidth), 0, 0, 0)
                .Width = RasterWidth
            End With
            TitelCanvas.Children.Add(tt)


            Dim tb As New TextBlock
            Dim weekStart As Date = StartVonDate


            With tb
                .Text = weekStart.AddDays(k - 1).ToString("dd.MM.yyyy") & "  " & weekStart.AddDays(k - 1).ToString("ddd")
                .FontSize = 16
                .Name = "Datum" & k.ToString
                .HorizontalAlignment = HorizontalAlignment.Center
                .Tag = StartVonDate.AddDays(k - 1)
                .Margin = New Thickness(3, 0, 0, 0)
                ' This matches only when StartVonDate has no time part; today's label is then
                ' magenta.
                If weekStart.AddDays(k - 1) = Date.Today Then
                    .Foreground = MainPage.colormagenta
                End If
            End With
            tt.Child = tb
        Next

        TitelCanvas.UpdateLayout()


    End Sub
    '*********************************************************************************************************************
    ' CanvasResizenn
    '*********************************************************************************************************************

    Public Sub CanvasResize()

        ' CanvasResize toggles between two heights: below 1800 it returns to 1800 px, otherwise it
        ' fits the grid to the screen. In portrait the fitted height is 728 minus both top rows
        ' and the title panel, after the all-day row is capped at 90 px. In landscape it is 480
        ' minus the title panel. Gridaufbau then redraws at the new height.
        If offset = 0 Then

            If ApptHeight < 1800 Then
                ApptHeight = 1800
            Else
                Dim Col0 As New RowDefinition
                Col0 = LayoutRoot.RowDefinitions(0)
                Dim Col1 As New RowDefinition
                Col1 = LayoutRoot.RowDefinitions(1)
                ' Row heights are read through their text form, which gives a number for rows
                ' sized in pixels.
                If CDbl(Col1.Height.ToString) > 90 Then
                    Col1.Height = New GridLength(90)
                End If
                Try
                    ' If the calculation with the title panel throws, it is repeated without the
                    ' title panel.
                    ApptHeight = (728 - CDbl(Col0.Height.ToString) - CDbl(Col1.Height.ToString) - TitlePanel.ActualHeight)
                Catch
                    ApptHeight = (728 - CDbl(Col0.Height.ToString) - CDbl(Col1.Height.ToString))
                End Try
            End If

        Else
            If ApptHeight < 1800 Then
                ApptHeight = 1800
            Else
                ApptHeight = 480 - TitlePanel.ActualHeight
            End If
        End If


        Gridaufbau()

    End Sub
    '*********************************************************************************************************************
    ' Gestures aufbauen
    '*********************************************************************************************************************
    Public Sub GestureListenerPinchDelta(ByVal sender As Object, ByVal e As PinchGestureEventArgs)

        ' Both orientations and both pinch directions call CanvasResize, so any pinch switches
        ' between the full 1800 px grid and the fitted one.
        If offset = 0 Then
            Select Case e.DistanceRatio
                Case Is >= 1
                    CanvasResize()
                Case Is < 1
                    CanvasResize()

            End Select


        Else

            Select Case e.DistanceRatio
                Case Is >= 1
                    CanvasResize()
                Case Is < 1
                    CanvasResize()

            End Select
        End If
    End Sub

    Public Sub GestureListenerFlick(ByVal sender As Object, ByVal e As FlickGestureEventArgs)
    End Sub

    Public Sub GestureListenerDragDelta(ByVal sender As Object, ByVal e As DragDeltaGestureEventArgs)


    End Sub


    Private Sub GestureListenerPinch(ByVal sender As Object, ByVal e As PinchGestureEventArgs)

        ' The same height toggle for this pinch event.
        CanvasResize()
    End Sub




    '*********************************************************************************************************************
    ' Anzeige des aktuellen Tages über Page5
    '*********************************************************************************************************************

    Public Sub AnzeigeAktuellenTag(sender As Object, e As Microsoft.Phone.Controls.GestureEventArgs)
        ' In the trial the purchase page is opened, but the navigation to the day view for today
        ' still follows.
        If App.IsTrial Then
            Me.NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))

        End If

        numWeekTapped = 0
        MainPage.curDate = Date.Today
        Me.NavigationService.Navigate(New Uri("/Page1.xaml", UriKind.Relative))
    End Sub

    '*********************************************************************************************************************
    ' bei horizontalem Wischen neu laden
    '*********************************************************************************************************************
    Private Sub GestureListener_DragCompleted(ByVal sender As Object, ByVal e As DragCompletedGestureEventArgs)

        ' A horizontal drag rescans the same week; StartVonDate is not changed.
        If e.Direction = System.Windows.Controls.Orientation.Horizontal Then

            ScanAppointments(Nothing, Nothing)

        End If


    End Sub
    '*********************************************************************************************************************
    ' Anzeige kleiner Applicationsmenu
    '*********************************************************************************************************************
    Private Sub ApplicationKleiner_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The font size drops by 2 per tap, down to 4, and the week view uses the same size as the
        ' month view.
        MainPage.Monthfontsize = MainPage.Monthfontsize - 2
        If MainPage.Monthfontsize < 4 Then MainPage.Monthfontsize = 4
        MainPage.Weekfontsize = MainPage.Monthfontsize

        Gridaufbau()
        Return
    End Sub
    '*********************************************************************************************************************
    ' Anzeige größer Applicationsmenu
    '*********************************************************************************************************************
    Private Sub ApplicationGroesser_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' The font size grows by 2 per tap, and Gridaufbau redraws the texts at the new size.
        MainPage.Monthfontsize = MainPage.Monthfontsize + 2
        MainPage.Weekfontsize = MainPage.Monthfontsize

        Gridaufbau()
        Return
    End Sub

    '*********************************************************************************************************************
    ' Woche berechnen
    '*********************************************************************************************************************
    Private Function GetFirstMondayOfYear(y As Integer) As Date
        ' Returns the Monday of the week that contains 4 January, which starts week 1 in ISO 8601
        ' numbering. DayOfWeek gives Sunday as 0, so it is taken as 7. A Sunday 4 January gives
        ' the Monday six days earlier, and a Thursday gives the Monday three days earlier.
        Dim iSo As Integer
        Dim firstDay As New Date(y, 1, 4)
        iSo = CInt(firstDay.DayOfWeek)
        If iSo = 0 Then
            iSo = 7
        End If
        Return firstDay.AddDays(1 - iSo)

    End Function

    Private Function getWeekNum(inDate As Date) As Integer
        ' Returns year * 100 + ISO week. From 29 December on, a date may already belong to week 1
        ' of the next year. Early January dates before the first Monday belong to the last week of
        ' the previous year.
        Dim iYear As Integer = inDate.Year
        Dim d As Date

        ' First check if new year
        ' Days < 4 could belong to week 53
        If inDate >= New Date(iYear, 12, 29) Then
            ' If the date has reached the first Monday of next year, its week counts toward next
            ' year; otherwise this year's first Monday is used.
            d = GetFirstMondayOfYear(iYear + 1)
            If inDate < d Then
                d = GetFirstMondayOfYear(iYear)
            Else
                'end of this year in week 1 of next year
                iYear = iYear + 1
            End If
        Else
            d = GetFirstMondayOfYear(iYear)
            ' Before this year's first Monday, Interlocked.Decrement lowers iYear by one and
            ' passes the new value, so both d and iYear refer to the previous year.
            If inDate < d Then
                ' last days of year
                ' could belong to the last week of previous year
                d = GetFirstMondayOfYear(System.Threading.Interlocked.Decrement(iYear))
            End If
        End If
        ' Full weeks since d, plus one. The only caller passes StartVonDate, a Monday, so Days is
        ' a multiple of 7 and the division is exact: a Monday 14 days after d gives week 3.
        Return CInt((iYear * 100) + ((inDate - d).Days / 7 + 1))
    End Function
End Class
