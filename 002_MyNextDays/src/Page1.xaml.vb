' Shows one day of appointments from the phone's calendars as a scaled time grid with a list of
' all-day items above it. Each visit, each day change and each timer tick at second 10 runs
' _LoadData, which clears the lists and starts one asynchronous search per account for
' MainPage.curDate. appointments_SearchCompleted counts replies per calendar in AppCount and
' gathers the enabled calendars' results in GesamtListe. Once every account has answered, the
' results are copied to Kopiealle, filtered to the day into Dynapp and drawn by Gridaufbau.
' Orientation, pinch and font-size changes redraw from Dynapp without searching again. Much of the
' state is kept in shared MainPage fields: the current date, display hours, colours, font size and
' the tapped appointment.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.UserData
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Threading
Imports System.Resources
Imports Localization

Partial Public Class Page1
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Pixel height that the hours from DisplayStart to DisplayEnde are stretched over. Every y
    ''' position in Gridaufbau is a fraction of it, and a pinch switches it between 1800 and the
    ''' smaller height.
    ''' </summary>
    Dim GesamtHoehe As Double = 800
    Dim AppDayGrids As String = ResourceVault.ReadEmbeddedString(24884)
    Dim AppDayGrids2 As Integer = 0
    Dim BreiteFull As Double = 768
    ''' <summary>
    ''' Drawing width of the grid: 480 in portrait and 728 in landscape. Hour lines run to it, and
    ''' appointment columns share what is left to the right of TitelX.
    ''' </summary>
    Dim BreiteClassic As Double = 480
    Dim ScrollPos As Double
    Dim IsScrolled As Boolean = False
    ''' <summary>
    ''' Replies received per calendar index in the current load round, with indices 0 to 20. A count
    ''' above zero marks that calendar as answered, and _LoadData zeroes the array before each
    ''' round.
    ''' </summary>
    Dim AppCount As Integer() = New Integer(20) {}
    ''' <summary>
    ''' Appointments that touch MainPage.curDate. Gridaufbau draws this list, and the title shows
    ''' its count, all-day items included.
    ''' </summary>
    Dim Dynapp As List(Of Appointment) = New List(Of Appointment)
    ''' <summary>
    ''' Snapshot of everything gathered, taken once all accounts have replied. GesamtListe_Zuweisung
    ''' filters it into Dynapp.
    ''' </summary>
    Dim Kopiealle As List(Of Appointment) = New List(Of Appointment)
    ''' <summary>
    ''' Collects results from enabled calendars while replies are still arriving.
    ''' </summary>
    Dim GesamtListe As List(Of Appointment) = New List(Of Appointment)
    Dim RefreshStatus As Integer
    ''' <summary>
    ''' Number of calendars that have replied so far. When it reaches MainPage.numAccounts, the
    ''' copy, filter and redraw run.
    ''' </summary>
    Dim fertig As Integer
    ''' <summary>
    ''' The page's one-second timer. It runs while the page is shown.
    ''' </summary>
    Dim timer As DispatcherTimer

    'Localization
    Dim Eigenschaften As String = ResourceVault.ReadEmbeddedString(24898)
    Dim Neugeladen As String = ResourceVault.ReadEmbeddedString(24910)
    Dim EntryAdd As String = ResourceVault.ReadEmbeddedString(24928)
    Dim InETypPage1 As String = ResourceVault.ReadEmbeddedString(24968)
    Dim kalSelect As String = ResourceVault.ReadEmbeddedString(25004)



    Public Sub New()
        InitializeComponent()
        ' The border around the all-day list stays hidden until Gridaufbau finds at least one
        ' all-day item.
        myBorder.Visibility = Visibility.Collapsed

        'Localization
        Dim strKultur As String = MainPage.Kultur
        Select Case strKultur
            Case ResourceVault.ReadEmbeddedString(25026)
            Case ResourceVault.ReadEmbeddedString(25034)
            Case ResourceVault.ReadEmbeddedString(25042)
            Case ResourceVault.ReadEmbeddedString(25050)
            Case Else
                kalSelect = ResourceVault.ReadEmbeddedString(25058)
        End Select

        ' The shown texts come from a ResourceManager over a resource set in this assembly and
        ' replace the field defaults. GetString returns Nothing for a missing key, which would
        ' leave a button without a label.
        Dim Localization As ResourceManager = New ResourceManager(ResourceVault.ReadEmbeddedString(25080), System.Reflection.Assembly.GetExecutingAssembly())

        Eigenschaften = Localization.GetString(ResourceVault.ReadEmbeddedString(25130))
        Neugeladen = Localization.GetString(ResourceVault.ReadEmbeddedString(25152))
        EntryAdd = Localization.GetString(ResourceVault.ReadEmbeddedString(25176))
        InETypPage1 = Localization.GetString(ResourceVault.ReadEmbeddedString(25218))
        AppDayGrids = Localization.GetString(ResourceVault.ReadEmbeddedString(25256))
        kalSelect = Localization.GetString(ResourceVault.ReadEmbeddedString(25276))

        ' Buttons and menu items are addressed by position. The application bar must therefore
        ' hold at least three icon buttons and two menu items in this order, or the index or the
        ' cast fails.
        CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = Eigenschaften
        CType(ApplicationBar.Buttons(1), ApplicationBarIconButton).Text = Neugeladen
        CType(ApplicationBar.Buttons(2), ApplicationBarIconButton).Text = kalSelect

        CType(ApplicationBar.MenuItems(0), ApplicationBarMenuItem).Text = EntryAdd
        CType(ApplicationBar.MenuItems(1), ApplicationBarMenuItem).Text = InETypPage1
        ' Both border brushes are looked up in the application's resources, so they follow the
        ' current theme.
        myBorder.Background = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25302)), System.Windows.Media.Brush)
        myBorder.BorderBrush = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25346)), System.Windows.Media.Brush)
        myBorder.BorderThickness = New Thickness(0.75)
        myBorder.Margin = New Thickness(0, 12, 0, 0)

    End Sub


    ''' <summary>
    ''' Leaving the page stops the timer, drops the partly gathered results and resets the week
    ''' view's day to today.
    ''' </summary>
    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        If timer IsNot Nothing Then timer.Stop()
        GesamtListe.Clear()
        MainPage.TagausWoche = System.DateTime.Today
    End Sub

    Protected Overrides Sub OnNavigatedTo(ByVal e As NavigationEventArgs)
        MyBase.OnNavigatedTo(e)

        MainPage.BackFromSettings = True


        ' The timer is created on the first visit and started again on each one.
        If timer Is Nothing Then
            timer = New DispatcherTimer()
            timer.Interval = TimeSpan.FromSeconds(1)
            ' The handler is attached only when the timer is created, so each tick runs
            ' OnTimerTick once however often the page is visited. OnNavigatedFrom only stops the
            ' timer.
            AddHandler timer.Tick, AddressOf Me.OnTimerTick
        End If
        timer.Start()

        ' Every visit starts a fresh load for whatever day MainPage.curDate holds.
        _LoadData(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Orders appointments by start time ascending. List.Sort is not stable, so appointments with
    ''' equal starts may come out in either order, which affects which column each lands in.
    ''' </summary>
    Private Shared Function AppointmentsCompare(ByVal x As Appointment, ByVal y As Appointment) As Integer
        Return x.StartTime.CompareTo(y.StartTime)
    End Function


    ''' <summary>
    ''' Rebuilds the whole canvas and the all-day list from Dynapp. A first pass over the timed
    ''' appointments counts the columns needed to fix the column width. A second pass draws timed
    ''' items as rectangles and routes all-day items into ListAllday. Finally it sizes the list row,
    ''' draws the current-time line and scrolls.
    ''' </summary>
    Public Sub Gridaufbau()

        Dim Prop As New System.Windows.Shapes.Rectangle
        Dim _allDayAppointment As Boolean = False


        Dim Breite As Double = 100
        Dim z As Integer
        Dim miTop As Double
        Dim miHeight As Double

        Dim myBrush As SolidColorBrush = Nothing



        Dim _spacing As Double

        ' This value is used as the x position of the label separator and as the
        ' left offset of every appointment column.
        Dim TitelX As Double = 60
        Dim IstVergangen As Boolean = False
        Dim i As Integer = 0
        Dim wo1 As Integer = 0

        myBrush = Nothing

        ' A DisplayEnde of 0 is read as 24, so the grid then runs to midnight.
        If MainPage.DisplayEnde = 0 Then MainPage.DisplayEnde = 24

        ' Number of hour rows shown; for example, 8 to 20 gives 12. It is kept at least 1 because
        ' it divides every position below.
        Dim DisplayAnzahlStunden As Integer = CInt(MainPage.DisplayEnde - MainPage.DisplayStart)
        If DisplayAnzahlStunden < 1 Then DisplayAnzahlStunden = 1

        Dim LastTop As Double = 0

        miHeight = 1

        Dynapp.Sort(AddressOf AppointmentsCompare)
        Dim _myCanvasT As Double

        ' OA dates count days as doubles. A difference from this value times 24 therefore gives
        ' hours after DisplayStart, and dividing by the hour count gives the fraction of the
        ' canvas height.
        Dim backDisplayStart As Double = MainPage.curDate.AddHours(MainPage.DisplayStart).ToOADate()

        'Beschriftung Gesamt anzahlTermine
        If System.DateTime.Compare(MainPage.curDate, MainPage.Heute) = 0 Then
            ' For today the title uses the current time; for another day it uses curDate.
            ' OnTimerTick rewrites this text every second.
            Page1Titel.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(25390)) & ResourceVault.ReadEmbeddedString(25396) & Dynapp.Count.ToString
            Page1Titel.Foreground = MainPage.colormagenta
        Else
            Page1Titel.Text = MainPage.curDate.ToString(ResourceVault.ReadEmbeddedString(25406)) & ResourceVault.ReadEmbeddedString(25412) & Dynapp.Count.ToString
            Page1Titel.Foreground = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25422)), System.Windows.Media.Brush)
        End If

        '#######Grid Aufbau #########################################
        If Dynapp.Count >= 0 Then
            ' Clearing first keeps repeated redraws from stacking copies of every element.
            myCanvas.Children.Clear()
            myCanvas.Height = GesamtHoehe

            'LINIEN
            Dim myLine1 As New Line()
            ' Two vertical lines at TitelX, covering the upper and lower half, separate the hour
            ' labels from the appointment columns.
            With myLine1
                .Stroke = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25466)), System.Windows.Media.Brush)
                .StrokeThickness = 0.75
                Dim myP1 As New Point()
                myP1.X = TitelX
                myP1.Y = 0

                Dim myP2 As New Point()
                myP2.X = TitelX
                myP2.Y = GesamtHoehe / 2

                .X1 = myP1.X
                .Y1 = myP1.Y
                .X2 = myP2.X
                .Y2 = myP2.Y
            End With
            myCanvas.Children.Add(myLine1)

            Dim myLine2 As New Line()
            With myLine2
                .Stroke = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25510)), System.Windows.Media.Brush)
                .StrokeThickness = 0.75

                Dim myP1 As New Point()
                myP1.X = TitelX
                myP1.Y = GesamtHoehe / 2

                Dim myP2 As New Point()
                myP2.X = TitelX
                myP2.Y = GesamtHoehe


                .X1 = myP1.X
                .Y1 = myP1.Y
                .X2 = myP2.X
                .Y2 = myP2.Y
            End With
            myCanvas.Children.Add(myLine2)


            ' The loop includes its end value, so 12 hours give 13 lines, the last on the bottom
            ' edge at GesamtHoehe. Each line and label sits at i × GesamtHoehe / hours; with 800
            ' px and 12 hours that is about every 66.7 px.
            For i = 0 To DisplayAnzahlStunden

                'horizontal Lines
                Dim myLine As New Line()
                With myLine
                    .Stroke = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25554)), System.Windows.Media.Brush)
                    .StrokeThickness = 0.5


                    Dim myP1 As New Point()
                    myP1.X = 0
                    myP1.Y = i * GesamtHoehe / DisplayAnzahlStunden

                    Dim myP2 As New Point()
                    myP2.X = BreiteClassic
                    myP2.Y = i * GesamtHoehe / DisplayAnzahlStunden

                    .X1 = myP1.X
                    .Y1 = myP1.Y
                    .X2 = myP2.X
                    .Y2 = myP2.Y
                End With
                myCanvas.Children.Add(myLine)

                ' Times
                Dim myText As New TextBlock()

                With myText
                    ' The label shows the hour number of that line, counted from DisplayStart.
                    .Text = (MainPage.DisplayStart + i).ToString & ResourceVault.ReadEmbeddedString(25598)
                    .Margin = New Thickness(3, i * GesamtHoehe / DisplayAnzahlStunden, 0, 0)
                    .TextAlignment = TextAlignment.Right
                    .HorizontalAlignment = Windows.HorizontalAlignment.Right
                End With
                myCanvas.Children.Add(myText)
            Next

            'Derz.Zeit Linie
            _myCanvasT = 0
            ' Current time as a fraction of the canvas height. It is negative before DisplayStart
            ' and above 1 after DisplayEnde, which later decides whether the now line is drawn.
            Dim iStunde As Double = DateTime.Now.ToOADate() - MainPage.curDate.AddHours(MainPage.DisplayStart).ToOADate()
            iStunde = iStunde * 24 / DisplayAnzahlStunden

            'Objects Counter
            z = 1

            'Lesen
            For Each app As Appointment In Dynapp

                _allDayAppointment = False

                ' An item counts as all-day if flagged so, or if it starts before its end date and
                ' ends more than two days after its start date, or if it lasts exactly one day
                ' starting at midnight. For example, 09:00 to 10:00 two days later counts, but
                ' 09:00 to 17:00 the next day does not and is drawn as a timed block.
                If app.IsAllDayEvent Or (app.StartTime < app.EndTime.Date And app.EndTime > app.StartTime.Date.AddDays(2)) Or (app.EndTime.ToOADate - app.StartTime.ToOADate = 1 And app.StartTime.TimeOfDay.TotalMinutes = 0) Then
                    _allDayAppointment = True
                Else
                    _allDayAppointment = False
                End If

                If Not _allDayAppointment Then

                    ' Trace with DisplayStart 8 and DisplayEnde 20 (12 hours): a 10:00 to 11:30
                    ' appointment gives top (2/24)×24/12 ≈ 0.167 and end fraction 3.5/12 ≈ 0.292.
                    ' Despite its name, miHeight holds the end fraction, and the height is their
                    ' difference.
                    miTop = app.StartTime.ToOADate - MainPage.curDate.AddHours(MainPage.DisplayStart).ToOADate
                    miTop = miTop * 24 / DisplayAnzahlStunden
                    If miTop < 0 Then
                        miTop = 0
                    End If

                    miHeight = app.EndTime.ToOADate - MainPage.curDate.AddHours(MainPage.DisplayStart).ToOADate
                    miHeight = miHeight * 24 / DisplayAnzahlStunden
                    If miHeight > 1 Then
                        miHeight = 1
                    End If

                    _spacing = miHeight - miTop
                    ' An appointment starting before the previous one's end fraction opens a new
                    ' column, and z never goes back down. For 9–11, 10–12 and 13–14, the second
                    ' starts before 11 and raises z to 2; the third starts after 12 and leaves it
                    ' at 2.
                    If miTop < LastTop Then
                        z = z + 1
                    End If


                    LastTop = miHeight

                End If

            Next


            ' Column width is the space right of TitelX divided by the column count. In portrait
            ' with z = 2 that is (480 − 2 − 60) / 2 = 209 px.
            Breite = (BreiteClassic - 2 - TitelX) / z

            ' The second pass restarts at column 0, so the first appointment sits directly at x =
            ' TitelX.
            LastTop = 0
            z = 0

            ' Rebuilt on every draw; wo1 counts the all-day entries added so that the list row can
            ' be sized afterwards.
            ListAllday.Items.Clear()
            wo1 = 0

            'Schreiben

            For Each app As Appointment In Dynapp


                'AccountColor
                If MainPage.AccountsFarbe Then
                    ' With account colours on, the appointment's account name is looked up in
                    ' MainPage.AccountName over indices 1 to numAccounts. A match gives that
                    ' account's colour; otherwise colorWeekStandard is used.
                    Dim Acc As Integer
                    myBrush = MainPage.colorWeekStandard
                    For Acc = 1 To MainPage.numAccounts
                        If app.Account.Name = MainPage.AccountName(Acc) Then
                            myBrush = MainPage.AccountColor(Acc)
                            Exit For
                        End If
                    Next
                End If

                ' Appointments that already ended are drawn dimmed further down.
                If app.EndTime < System.DateTime.Now Then
                    IstVergangen = True
                Else
                    IstVergangen = False
                End If

                ' Allday?
                If app.IsAllDayEvent Then
                    _allDayAppointment = True

                ElseIf app.StartTime < app.EndTime.Date And app.EndTime > app.StartTime.Date.AddDays(2) Then
                    _allDayAppointment = True

                ElseIf app.EndTime.ToOADate - app.StartTime.ToOADate = 1 And app.StartTime.TimeOfDay.TotalMinutes = 0 Then
                    _allDayAppointment = True
                    'Mitternacht -> Allday
                Else
                    _allDayAppointment = False

                End If

                ' The three all-day tests from the first pass are repeated here one by one.
                ' All-day items go into ListAllday and never reach the canvas or the column count.
                If _allDayAppointment Then

                    'Liste
                    wo1 = wo1 + 1

                    Dim mytext As TextBlock = New TextBlock()

                    Dim strSubject As String
                    If app.IsPrivate Then
                        strSubject = ResourceVault.ReadEmbeddedString(25608)
                    Else
                        strSubject = app.Subject
                    End If
                    Dim strCompleteText As String = strSubject

                    ' Duration and year comparison choose the date format below. The month
                    ' comparison is computed alongside them.
                    Dim tp As TimeSpan = app.EndTime - app.StartTime
                    Dim _sameYear As Boolean = app.EndTime.Year = app.StartTime.Year
                    Dim _sameMonth As Boolean = app.EndTime.Month = app.StartTime.Month

                    ' Items lasting more than one day get a text of the form date range, then
                    ' subject. Shorter all-day items take the plain branch further down.
                    If System.DateTime.Compare(app.StartTime, MainPage.curDate.AddDays(1)) <= 0 And tp.TotalDays > 1 Then


                        Dim strZeige As String = ResourceVault.ReadEmbeddedString(25618)

                        ' For flagged all-day events, the end shown is moved back one day, so an
                        ' event ending at a midnight shows the last day it covers. Other long
                        ' items show their real end.
                        If app.IsAllDayEvent Then

                            If _sameYear Then

                                strZeige = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25624)) & ResourceVault.ReadEmbeddedString(25634) & app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25642))
                                strCompleteText = strZeige

                                strZeige = app.EndTime.AddDays(-1).ToString(ResourceVault.ReadEmbeddedString(25650)) & ResourceVault.ReadEmbeddedString(25660) & app.EndTime.AddDays(-1).ToString(ResourceVault.ReadEmbeddedString(25668))
                                strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(25676) & strZeige


                            Else

                                strZeige = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25690)) & ResourceVault.ReadEmbeddedString(25700) & app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25708))
                                strCompleteText = strZeige

                                strZeige = app.EndTime.AddDays(-1).ToString(ResourceVault.ReadEmbeddedString(25714)) & ResourceVault.ReadEmbeddedString(25724) & app.EndTime.AddDays(-1).ToString(ResourceVault.ReadEmbeddedString(25732))
                                strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(25738) & strZeige

                            End If

                        Else


                            If _sameYear Then
                                strZeige = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25752)) & ResourceVault.ReadEmbeddedString(25762) & app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25770))
                                strCompleteText = strZeige

                                strZeige = app.EndTime.ToString(ResourceVault.ReadEmbeddedString(25778)) & ResourceVault.ReadEmbeddedString(25788) & app.EndTime.ToString(ResourceVault.ReadEmbeddedString(25796))
                                strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(25804) & strZeige

                            Else
                                strZeige = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25818)) & ResourceVault.ReadEmbeddedString(25828) & app.StartTime.ToString(ResourceVault.ReadEmbeddedString(25836))
                                strCompleteText = strZeige

                                strZeige = app.EndTime.ToString(ResourceVault.ReadEmbeddedString(25842)) & ResourceVault.ReadEmbeddedString(25852) & app.EndTime.ToString(ResourceVault.ReadEmbeddedString(25860))
                                strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(25866) & strZeige


                            End If

                        End If

                        ' The subject is appended after the range, joined by the same separator
                        ' that the split below cuts on.
                        strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(25880) & strSubject

                        mytext.Text = strCompleteText
                        mytext.Foreground = MainPage.colorWeekFortsetzung


                        'Liste text bearbeiten
                        Dim textfarbe_liste As List(Of System.Windows.Documents.Inline) = New List(Of System.Windows.Documents.Inline)
                        Dim strtext As String = mytext.Text
                        Dim delimiters As String() = {ResourceVault.ReadEmbeddedString(25896)}
                        ' The text is cut into pieces. Split drops the delimiter, so the runs
                        ' built below hold only the pieces between delimiters.
                        Dim words As String() = strtext.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                        For Each word As String In words
                            ' IndexOf finds the first occurrence, so a piece whose text repeats an
                            ' earlier one is treated as that earlier position.
                            Select Case words.ToList.IndexOf(word)

                                Case 0 'Zeitraum
                                    Dim myrun As New Windows.Documents.Run()
                                    myrun.Text = word
                                    myrun.Foreground = MainPage.colorWeekFortsetzung
                                    textfarbe_liste.Add(myrun)
                                Case 1 'Subject

                                    Dim wort_ist_drin As Boolean = False
                                    Try
                                        ' The subject piece takes the colour of the first
                                        ' MainPage.WortListe entry whose text it contains. If none
                                        ' matches, or the scan throws, the default continuation
                                        ' colour is used.
                                        For Each Textfa As ColorItem In MainPage.WortListe
                                            If word.Contains(Textfa.Text) Then
                                                Dim myrun As New Windows.Documents.Run()
                                                myrun.Text = word
                                                myrun.Foreground = Textfa.Color
                                                textfarbe_liste.Add(myrun)
                                                wort_ist_drin = True
                                                Exit For
                                            End If
                                        Next
                                    Catch
                                    End Try
                                    If Not wort_ist_drin Then
                                        Dim myrun As New Windows.Documents.Run()
                                        myrun.Text = word
                                        myrun.Foreground = MainPage.colorWeekFortsetzung
                                        textfarbe_liste.Add(myrun)
                                    End If
                                Case Else
                                    Dim myrun As New Windows.Documents.Run()
                                    myrun.Text = word
                                    myrun.Foreground = MainPage.colorWeekFortsetzung
                                    textfarbe_liste.Add(myrun)
                            End Select

                        Next

                        ' The plain text is emptied so that only the coloured runs are shown.
                        mytext.Text = String.Empty
                        For Each farb_text As Windows.Documents.Inline In textfarbe_liste
                            mytext.Inlines.Add(farb_text)
                        Next

                        'Listenobjekt
                        Dim cont As New ListBoxItem()

                        ' Two-column grid: a 30-px marker column on the left and the wrapping text
                        ' in column 1, row 0.
                        Dim myGridL As New Grid()
                        Dim gr1 As New RowDefinition
                        Dim gr2 As New RowDefinition
                        Dim col1 As New ColumnDefinition
                        Dim col2 As New ColumnDefinition
                        col1.Width = New GridLength(30)
                        With myGridL
                            .RowDefinitions.Add(gr1)
                            .RowDefinitions.Add(gr2)
                            .ColumnDefinitions.Add(col1)
                            .ColumnDefinitions.Add(col2)
                        End With

                        With mytext
                            .SetValue(Grid.RowProperty, 0)
                            .SetValue(Grid.ColumnProperty, 1)
                            .TextWrapping = TextWrapping.Wrap
                        End With


                        ' Continuation items are marked with a filled 8-px dot, in the account
                        ' colour when that option is on.
                        Dim RingL As New Ellipse
                        With RingL
                            .Height = 8
                            .Width = 8
                            .Margin = New Thickness(0, 9, 0, 0)
                            'Farbe am Ring
                            If MainPage.AccountsFarbe Then
                                .Stroke = myBrush
                                .Fill = myBrush
                            Else
                                .Stroke = MainPage.colorWeekFortsetzung
                                .Fill = MainPage.colorWeekFortsetzung
                            End If

                        End With

                        myGridL.Children.Add(RingL)

                        myGridL.Children.Add(mytext)

                        cont.Content = myGridL
                        ' The appointment travels in Tag so that ListBox_SelectionChanged can hand
                        ' it on.
                        cont.Tag = app

                        ListAllday.Items.Add(cont)

                    Else
                        'Für Normale Daueraks zeigen am Dieser Tag grids
                        mytext.Text = strCompleteText
                        ' An all-day item lasting at most one day shows only its subject, in
                        ' colorWeekFullday, marked by an outlined bar instead of a dot.
                        mytext.Foreground = MainPage.colorWeekFullday

                        Dim cont As New ListBoxItem()

                        Dim myGridL As New Grid()
                        Dim gr1 As New RowDefinition
                        Dim gr2 As New RowDefinition
                        Dim col1 As New ColumnDefinition
                        Dim col2 As New ColumnDefinition
                        col1.Width = New GridLength(30)
                        With myGridL
                            .RowDefinitions.Add(gr1)
                            .RowDefinitions.Add(gr2)
                            .ColumnDefinitions.Add(col1)
                            .ColumnDefinitions.Add(col2)
                        End With

                        With mytext
                            .SetValue(Grid.RowProperty, 0)
                            .SetValue(Grid.ColumnProperty, 1)
                        End With


                        ' The 6 × 14 bar is drawn with a stroke only and no fill.
                        Dim VorRechteck As New Rectangle
                        With VorRechteck
                            .Height = 14
                            .Width = 6
                            .Margin = New Thickness(0, 6, 0, 0)
                            .VerticalAlignment = Windows.VerticalAlignment.Top
                            .HorizontalAlignment = Windows.HorizontalAlignment.Center
                            'Farbe am Rechteck
                            If MainPage.AccountsFarbe Then
                                .Stroke = myBrush
                            Else
                                .Stroke = MainPage.colorWeekFullday
                            End If
                        End With

                        myGridL.Children.Add(VorRechteck)

                        myGridL.Children.Add(mytext)


                        cont.Content = myGridL
                        cont.Tag = app

                        ListAllday.Items.Add(cont)


                    End If


                Else

                    ' Normale Termine zeichnen *********************************


                    If app.EndTime.ToOADate < backDisplayStart Then
                        ' Appointments that end before the first shown hour are not drawn.
                        Continue For
                    End If


                    miTop = app.StartTime.ToOADate - backDisplayStart
                    miHeight = app.EndTime.ToOADate - backDisplayStart

                    miTop = miTop * 24 / DisplayAnzahlStunden
                    miHeight = miHeight * 24 / DisplayAnzahlStunden

                    ' Clamping cuts an appointment that starts before DisplayStart, or runs past
                    ' DisplayEnde, at the canvas edges. For example, 06:00 to 09:00 with
                    ' DisplayStart 8 is drawn from the top.
                    If miTop < 0 Then
                        miTop = 0
                    End If
                    If miHeight > 1 Then
                        miHeight = 1
                    End If

                    _spacing = miHeight - miTop

                    ' Same column rule as the first pass, but z starts at 0 here, so column k sits
                    ' at x = TitelX + k × Breite.
                    If miTop < LastTop Then
                        z = z + 1
                    End If


                    'Termin Rechteck zeichnen
                    If miHeight <= 0 Then Continue For
                    ' Also skipped are items that end at or above the top or start at or below the
                    ' bottom; these do not move LastTop either.
                    If miTop >= 1 Then Continue For

                    Dim myAppRechteck As New Rectangle
                    With myAppRechteck
                        ' Height and top come from the fractions. In the 10:00 to 11:30 trace with
                        ' 800 px, the block is (0.292 − 0.167) × 800 ≈ 100 px tall at y ≈ 133.
                        .Height = _spacing * GesamtHoehe
                        .Width = Breite
                        .Margin = New Thickness(TitelX + z * Breite, GesamtHoehe * miTop, 0, 0)

                        'Rahmenfarbe
                        If MainPage.AccountsFarbe = False Then
                            .Stroke = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25910)), System.Windows.Media.Brush)
                        Else
                            .Stroke = myBrush
                        End If
                        .StrokeThickness = 1

                        'Fillfarbe
                        If MainPage.AccountsFarbe = False Then
                            ' Fill is the theme resource brush or the account colour when
                            ' AppRahmenFill is set. Otherwise it is plain black or white depending
                            ' on MainPage.curTheme.
                            If MainPage.AppRahmenFill = True Then
                                .Fill = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(25954)), System.Windows.Media.Brush)
                            ElseIf MainPage.curTheme = True Then
                                .Fill = MainPage.Black
                            Else
                                .Fill = MainPage.White
                            End If
                        Else
                            If MainPage.AppRahmenFill = True Then
                                .Fill = myBrush
                            ElseIf MainPage.curTheme = True Then
                                .Fill = MainPage.Black
                            Else
                                .Fill = MainPage.White
                            End If
                        End If
                        If IstVergangen Then
                            .Opacity = 1
                            ' The stroke brush may be shared with other elements, or missing for an
                            ' unmatched account, so a copy of it is dimmed.
                            If TypeOf .Stroke Is SolidColorBrush Then
                                .Stroke = New SolidColorBrush(CType(.Stroke, SolidColorBrush).Color)
                                .Stroke.Opacity = 0.7
                            End If
                        ElseIf MainPage.AppRahmenFill = True Then
                            .Opacity = 1
                        Else
                            .Opacity = 1
                        End If
                    End With

                    myAppRechteck.Tag = app

                    AddHandler myAppRechteck.Tap, AddressOf Me.Text_Click
                    myCanvas.Children.Add(myAppRechteck)


                    ' A 10-px coloured bar along the left edge of the block, filled with the
                    ' current account brush and dimmed for past items.
                    Dim myAppRandL As New Rectangle
                    With myAppRandL
                        .Height = _spacing * GesamtHoehe
                        .Width = 10
                        .Margin = New Thickness(TitelX + 1 + z * Breite, GesamtHoehe * miTop, 0, 0)
                        .Fill = myBrush
                        .StrokeThickness = 1
                        If IstVergangen Then
                            .Opacity = 0.7
                        End If

                    End With

                    myCanvas.Children.Add(myAppRandL)

                    'Termin Text
                    Dim mytext As New DynamicTextBlock()
                    ' The text starts 14 px right of the column edge, clearing the bar, and is 12
                    ' px narrower than the column.
                    With mytext

                        Dim strCompleteText = String.Empty
                        Dim varDauer As Integer = 0
                        Dim varStartTag As Date
                        Dim VarEndeTag As Date

                        ' Private appointments show only the placeholder text: no times, subject,
                        ' location or details.
                        If app.IsPrivate Then
                            strCompleteText = ResourceVault.ReadEmbeddedString(25994)
                        Else

                            varDauer = CInt(app.EndTime.ToOADate - app.StartTime.ToOADate)
                            varStartTag = app.StartTime.Date
                            VarEndeTag = app.EndTime.Date

                            ' For a same-day appointment, the time range leads the text only while
                            ' its column index is at most 5; in further columns the subject takes
                            ' its place. Multi-day ones use separate formats depending on whether
                            ' they started before today.
                            If VarEndeTag = varStartTag Then
                                If z <= 5 Then
                                    strCompleteText = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(26004)) & ResourceVault.ReadEmbeddedString(26010) & app.EndTime.ToString(ResourceVault.ReadEmbeddedString(26020))
                                Else
                                    strCompleteText = app.Subject

                                End If
                            ElseIf varStartTag < Date.Today Then 'LÄNGER

                                strCompleteText = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(26026)) & ResourceVault.ReadEmbeddedString(26032) & app.EndTime.ToString(ResourceVault.ReadEmbeddedString(26042))
                            ElseIf VarEndeTag > Date.Today Then

                                strCompleteText = app.StartTime.ToString(ResourceVault.ReadEmbeddedString(26048)) & ResourceVault.ReadEmbeddedString(26054) & app.EndTime.ToString(ResourceVault.ReadEmbeddedString(26064))
                            End If

                            ' Subject, location and details are appended in this order, each after
                            ' its own separator.
                            strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(26070) & app.Subject
                            strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(26076) & app.Location
                            strCompleteText = strCompleteText & ResourceVault.ReadEmbeddedString(26084) & app.Details


                        End If

                        .HorizontalContentAlignment = Windows.HorizontalAlignment.Left
                        .VerticalContentAlignment = Windows.VerticalAlignment.Top

                        .Text = strCompleteText
                        .FontSize = MainPage.Dayfontsize


                        If MainPage.AppRahmenFill Then
                            .Foreground = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(26092)), System.Windows.Media.Brush)
                        Else
                            .Foreground = CType(System.Windows.Application.Current.Resources.Item(ResourceVault.ReadEmbeddedString(26136)), System.Windows.Media.Brush)
                        End If
                        .TextWrapping = TextWrapping.Wrap

                        .Height = _spacing * GesamtHoehe
                        .Width = Breite - 12
                        .Margin = New Thickness(11 + TitelX + 3 + z * Breite, GesamtHoehe * miTop, 0, 0)

                        Try
                            ' Unlike the all-day list, no loop exit is taken here. Every matching
                            ' WortListe entry overwrites the foreground, so the last match wins.
                            For Each Textfa As ColorItem In MainPage.WortListe
                                If mytext.Text.Contains(Textfa.Text) Then
                                    .Foreground = Textfa.Color
                                End If
                            Next
                        Catch
                        End Try


                    End With
                    mytext.Tag = app

                    'Transparenz Eintragen
                    If IstVergangen Then
                        ' Past appointments are dimmed here as well; their text is shown at half
                        ' opacity.
                        mytext.Opacity = 0.5
                    Else
                        mytext.Opacity = 1
                    End If

                    AddHandler mytext.Tap, AddressOf Me.Text_Click
                    myCanvas.Children.Add(mytext)

                    ' Only drawn appointments move LastTop, which is the end fraction the next
                    ' start is compared with.
                    LastTop = miHeight

                End If

            Next

            myCanvas.VerticalAlignment = Windows.VerticalAlignment.Center

            ' Each all-day entry gets 30 px, capped at 90, and the layout row adds 20, capped at
            ' 110. Two entries give 60 and 80; four give 90 and 110. Without entries the row
            ' shrinks to 10.
            If wo1 > 0 Then
                ListAllday.Visibility = Windows.Visibility.Visible
                myBorder.Visibility = Windows.Visibility.Visible
                ListAllday.Height = 30 * wo1
                If ListAllday.Height > 90 Then ListAllday.Height = 90

                Dim rowHeight As Double = 30 * wo1 + 20
                If rowHeight > 110 Then rowHeight = 110
                LayoutRoot.RowDefinitions(1).Height = New GridLength(rowHeight)

            Else
                ListAllday.Visibility = Windows.Visibility.Collapsed
                LayoutRoot.RowDefinitions(1).Height = New GridLength(10)
            End If

            'Derz Linie
            If System.DateTime.Compare(MainPage.curDate, System.DateTime.Today) = 0 Then
                ' The now line is only considered when the shown day is today. Its y position is
                ' the current fraction times the canvas height.
                _myCanvasT = iStunde * GesamtHoehe

                Dim myLines As New Line
                Dim myPs1 As New Point()
                myPs1.X = 0
                myPs1.Y = _myCanvasT

                Dim myPs2 As New Point()
                myPs2.X = BreiteClassic
                myPs2.Y = _myCanvasT

                With myLines
                    ' It is drawn only while the current time falls inside the displayed hours.
                    If iStunde <= 1 And iStunde >= 0 Then
                        .X1 = myPs1.X
                        .Y1 = myPs1.Y
                        .X2 = myPs2.X
                        .Y2 = myPs2.Y
                        .Stroke = MainPage.colormagenta
                        .StrokeThickness = 2
                        .Opacity = 1

                        myCanvas.Children.Add(myLines)
                    End If
                End With

                With myScrollViewer
                    ' If the point two hours after now lies below the visible area, the view
                    ' scrolls so that two hours before now is at the top. With 12 hours, 800 px
                    ' and now at 0.5, the target is about 533 px and the new offset about 267 px.
                    If .VerticalOffset + .ViewportHeight < (iStunde + 2 / DisplayAnzahlStunden) * GesamtHoehe Then
                        _myCanvasT = (iStunde - 2 / DisplayAnzahlStunden) * GesamtHoehe
                        myScrollViewer.UpdateLayout()
                        myScrollViewer.ScrollToVerticalOffset(_myCanvasT)
                    End If
                End With
                _myCanvasT = (iStunde - 2 / DisplayAnzahlStunden) * GesamtHoehe

            End If

        End If
        '###################################################################################

    End Sub

    ''' <summary>
    ''' Both the text block and the rectangle of a timed appointment carry it in Tag. If the sender
    ''' is not a DynamicTextBlock, the cast throws and the Rectangle path is taken. The appointment
    ''' is left in MainPage.ListApp for the target page.
    ''' </summary>
    Public Sub Text_Click(sender As Object, e As System.Windows.Input.GestureEventArgs)

        Try
            Dim Text As DynamicTextBlock = CType(sender, DynamicTextBlock)
            MainPage.ListApp = CType(Text.Tag, Appointment)
        Catch ex As Exception
            Dim RectApp = CType(sender, Rectangle)
            MainPage.ListApp = CType(RectApp.Tag, Appointment)
        End Try


        Dim gotoLink As String = ResourceVault.ReadEmbeddedString(26180)
        Me.NavigationService.Navigate(New Uri(gotoLink, UriKind.Relative))


    End Sub

    ''' <summary>
    ''' Hands the tapped all-day entry's appointment to MainPage.ListApp and navigates to the page
    ''' named by the stored link.
    ''' </summary>
    Private Sub ListBox_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ListAllday.SelectionChanged

        MainPage.mySelectedItemIndex = -1

        Dim myAppt As Appointment
        Dim lb As ListBox = TryCast(sender, ListBox)

        ' Clearing the selection raises this event with nothing selected; that case is ignored.
        If lb.SelectedItem Is Nothing Then
            Return
        Else

            'Textfeld AsSender
            Dim selectedItem As ListBoxItem = CType(lb.SelectedItem, ListBoxItem)
            myAppt = CType(selectedItem.Tag, Appointment)

            MainPage.ListApp = myAppt

            ' Navigate
            Dim link As String = ResourceVault.ReadEmbeddedString(26232)
            Me.NavigationService.Navigate(New Uri(link, UriKind.Relative))

        End If

    End Sub

    ''' <summary>
    ''' The Portrait flag covers both portrait directions; every other orientation is treated as
    ''' landscape. The width change is only visible after the full redraw.
    ''' </summary>
    Private Sub myPage_OrientationChanged(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.OrientationChangedEventArgs) Handles Me.OrientationChanged
        If (e.Orientation And PageOrientation.Portrait) = PageOrientation.Portrait Then
            AppDayGrids2 = 0
            BreiteClassic = 480
            myBorder.Width = BreiteClassic - 2

            Gridaufbau()
        Else
            AppDayGrids2 = 1
            BreiteClassic = 728
            myBorder.Width = BreiteClassic - 2

            Gridaufbau()
        End If
    End Sub

    ''' <summary>
    ''' Runs once a second while the page is shown. It keeps the title clock current and reloads
    ''' once a minute.
    ''' </summary>
    Public Sub OnTimerTick()

        If System.DateTime.Compare(MainPage.curDate.Date, MainPage.Heute) = 0 Then

            ' For today, the title is built from two time formats and the appointment count. It is
            ' then split so that the first two pieces are shown in magenta and the rest in white.
            Page1Titel.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(26284)) & ResourceVault.ReadEmbeddedString(26290) & DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(26308)) & ResourceVault.ReadEmbeddedString(26314) & Dynapp.Count.ToString

            Dim textfarbe_liste As List(Of System.Windows.Documents.Inline) = New List(Of System.Windows.Documents.Inline)
            Dim strtext As String = Page1Titel.Text
            Dim delimiters As String() = {ResourceVault.ReadEmbeddedString(26334)}
            Dim words As String() = strtext.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
            For Each word As String In words
                ' As in Gridaufbau, IndexOf picks the first occurrence, so a repeated piece takes
                ' the colour of its first position.
                Select Case words.ToList.IndexOf(word)

                    Case 0
                        Dim myrun As New Windows.Documents.Run()
                        myrun.Text = word
                        myrun.Foreground = MainPage.colormagenta
                        textfarbe_liste.Add(myrun)

                    Case 1
                        Dim myrun As New Windows.Documents.Run()
                        myrun.Text = word
                        myrun.Foreground = MainPage.colormagenta
                        textfarbe_liste.Add(myrun)

                    Case Else
                        Dim myrun As New Windows.Documents.Run()
                        myrun.Text = word
                        myrun.Foreground = MainPage.White
                        textfarbe_liste.Add(myrun)
                End Select

            Next


            Page1Titel.Text = String.Empty
            For Each farb_text As Windows.Documents.Inline In textfarbe_liste
                Page1Titel.Inlines.Add(farb_text)
            Next

        Else

            Page1Titel.Text = MainPage.curDate.ToString(ResourceVault.ReadEmbeddedString(26348)) & ResourceVault.ReadEmbeddedString(26354) & Dynapp.Count.ToString
        End If

        ' With one-second ticks, the seconds value 10 comes up about once a minute. That tick
        ' clears the lists and starts a new search round.
        If DateTime.Now.Second = 10 Then
            Dynapp.Clear()
            Kopiealle.Clear()
            _LoadData(Nothing, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Remembers where the user left the scroll position after a drag.
    ''' </summary>
    Private Sub myScrollViewer_ManipulationCompleted(sender As Object, e As System.Windows.Input.ManipulationCompletedEventArgs) Handles myScrollViewer.ManipulationCompleted
        ScrollPos = myScrollViewer.VerticalOffset
        IsScrolled = True
    End Sub

    ''' <summary>
    ''' Copies into Dynapp the appointments that touch the day from curDate to the next midnight. An
    ''' appointment ending exactly at curDate's midnight fails all four tests. One running 23:00 to
    ''' 01:00 passes the second test, as does one starting exactly at the next midnight. Errors on
    ''' single items are swallowed, and those items are left out.
    ''' </summary>
    Private Sub GesamtListe_Zuweisung()

        Dim backCurDate As Date = MainPage.curDate
        Dim backCurDate1 As Date = MainPage.curDate.AddDays(1)

        Dynapp.Clear()
        For Each app As Appointment In Kopiealle

            Try
                If ((app.StartTime >= backCurDate And app.EndTime <= backCurDate1) Or
                    (app.StartTime <= backCurDate1 And app.EndTime >= backCurDate1)) Or
                    (app.StartTime <= backCurDate And app.EndTime > backCurDate) Or (app.StartTime <= backCurDate And app.EndTime >= backCurDate1) Then

                    Dynapp.Add(app)
                End If

            Catch
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Starts a new load round. Stopping the timer is not needed, because replies for another start
    ''' date are dropped in appointments_SearchCompleted.
    ''' </summary>
    Private Sub _LoadData(ByVal sender As Object, ByVal e As EventArgs)

        'New Events at changing Calendar
        Dim apts As New Appointments
        AddHandler apts.SearchCompleted, AddressOf appointments_SearchCompleted

        Dim dtBegin As Date = MainPage.curDate
        Dim dteEnd As Date = dtBegin.AddDays(1)
        Dim AnzahlEventsMonat As Integer = 500
        Dim thisAccount As Account
        Dim tmp As Integer


        ' Reply counters and all three lists are reset, so the redraw only happens after every
        ' account answers again.
        Array.Clear(AppCount, 0, AppCount.Length)

        Kopiealle.Clear()
        GesamtListe.Clear()
        Dynapp.Clear()

        tmp = 0

        ' One search per account, limited to 500 results. The state string is the account name
        ' followed by its 1-based position, which the completion handler matches against
        ' MainPage.Kalendername.
        For Each thisAccount In New Appointments().Accounts

            tmp = tmp + 1


            ' All searches share one Appointments object and one completion handler, so replies
            ' can arrive in any order.
            apts.SearchAsync(dtBegin, dteEnd, AnzahlEventsMonat, thisAccount, thisAccount.Name.ToString & tmp.ToString)

        Next
    End Sub

    Private Sub appointments_SearchCompleted(ByVal sender As Object, ByVal e As AppointmentsSearchEventArgs)
        Dim strname As String = CStr(e.State)

        ' A reply for another day belongs to an earlier round and is ignored.
        If e.StartTimeInclusive <> MainPage.curDate Then Exit Sub

        Dim vonKalender As Integer
        Dim j As Integer
        Dim AnzahlKalender As Integer


        ' The reply's state is matched to a calendar index. If no name matches, vonKalender stays
        ' 0 and the reply is counted under index 0.
        For j = 1 To MainPage.numAccounts
            If String.Equals(strname, MainPage.Kalendername(j)) Then
                vonKalender = j
            End If
        Next

        ' If no calendar is enabled, the first one is switched on so that at least one calendar
        ' contributes.
        AnzahlKalender = 0
        For i As Integer = 1 To MainPage.numAccounts
            If MainPage.Kalender(i) Then
                AnzahlKalender = AnzahlKalender + 1
            End If
        Next

        If AnzahlKalender = 0 Then
            MainPage.Kalender(1) = True
            AnzahlKalender = 1
        End If


        ' Results are only taken from an enabled calendar's first reply. A repeated reply or one
        ' from a disabled calendar is just counted, so no appointments are added twice.
        If MainPage.Kalender(vonKalender) And AppCount(vonKalender) = 0 Then
            AppCount(vonKalender) = AppCount(vonKalender) + 1

            fertig = 0
            For i As Integer = 1 To MainPage.numAccounts
                If AppCount(i) > 0 Then
                    fertig = fertig + 1
                End If
            Next

            'Erster Neuer Kalender dann Liste leeren!!
            If fertig = 1 Then
                ' The first calendar to answer starts the collected list afresh.
                GesamtListe.Clear()
            End If


            ' Each result is copied into GesamtListe; if enumerating them fails, a message box is
            ' shown.
            Try
                For Each appt As Appointment In e.Results
                    GesamtListe.Add(appt)
                Next

            Catch ex As Exception
                MessageBox.Show(ResourceVault.ReadEmbeddedString(26364))
            End Try

        Else
            ' Replies from disabled calendars still count toward completion, so the page does not
            ' wait for them forever.
            AppCount(vonKalender) = AppCount(vonKalender) + 1

            fertig = 0
            For i As Integer = 1 To MainPage.numAccounts
                If AppCount(i) > 0 Then
                    fertig = fertig + 1
                End If
            Next
        End If

        ' With three accounts, the third distinct calendar reply triggers the snapshot, the day
        ' filter and the redraw.
        If fertig >= MainPage.numAccounts Then
            Kopiealle.Clear()
            For Each appt As Appointment In GesamtListe
                Kopiealle.Add(appt)
            Next
            GesamtListe_Zuweisung()
            Gridaufbau()

        End If
    End Sub


    Private Sub Vor_Click(sender As System.Object, e As System.EventArgs)

        If App.IsTrial Then
            Dim link As String = ResourceVault.ReadEmbeddedString(26412)
            Me.NavigationService.Navigate(New Uri(link, UriKind.Relative))
        End If

        ' Advances one day and reloads. Replies still in flight for the old day no longer match
        ' curDate and are ignored.
        Dim datum_plus_1 As DateTime = MainPage.curDate.AddDays(1)
        MainPage.curDate = datum_plus_1

        _LoadData(Nothing, Nothing)
    End Sub

    Private Sub Zurueck_Click(sender As System.Object, e As System.EventArgs)

        ' Steps back one day and reloads.
        Dim datum_minus_1 As DateTime = MainPage.curDate.AddDays(-1)
        MainPage.curDate = datum_minus_1

        _LoadData(Nothing, Nothing)

    End Sub

    Sub GestureListenerFlick(sender As Object, e As Microsoft.Phone.Controls.FlickGestureEventArgs)

    End Sub

    Private Sub GestureListenerPinch(sender As Object, e As PinchGestureEventArgs)
        ' Each pinch toggles the canvas height and redraws.
        CanvasResize()

    End Sub

    ''' <summary>
    ''' Toggles between the tall 1800-px grid and the compact one. In portrait the compact height is
    ''' 800. In landscape it is 480 minus the title panel's current height; for example, a 100-px
    ''' title gives 380.
    ''' </summary>
    Sub CanvasResize()

        If AppDayGrids2 = 0 Then
            If GesamtHoehe < 1800 Then
                GesamtHoehe = 1800
            Else
                Try
                    GesamtHoehe = 800
                Catch
                    GesamtHoehe = 800
                End Try
            End If

        Else
            If GesamtHoehe < 1800 Then
                GesamtHoehe = 1800

            Else
                GesamtHoehe = 480 - TitlePanel.ActualHeight
            End If
        End If
        Gridaufbau()

    End Sub

    Private Sub ApplicationKleiner_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Font Size setzen
        MainPage.Dayfontsize = MainPage.Dayfontsize - 2
        ' Shrinks by 2 but never below 4. The new size applies to appointment texts on the next
        ' redraw.
        If MainPage.Dayfontsize < 4 Then MainPage.Dayfontsize = 4
        Gridaufbau()
    End Sub

    Private Sub ApplicationGroesser_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Grows by 2 with no upper limit, then redraws.
        MainPage.Dayfontsize = MainPage.Dayfontsize + 2
        Gridaufbau()
    End Sub

    Private Sub SelectDate_Click(sender As Object, e As EventArgs)

        If App.IsTrial Then
            Dim link As String = ResourceVault.ReadEmbeddedString(26442)
            Me.NavigationService.Navigate(New Uri(link, UriKind.Relative))
        End If

        ' curDate is set to the current moment, including the time of day, before navigating to
        ' the page named by the stored link.
        MainPage.curDate = System.DateTime.Now

        Dim link1 As String = ResourceVault.ReadEmbeddedString(26472)
        Me.NavigationService.Navigate(New Uri(link1, UriKind.Relative))
    End Sub

End Class
