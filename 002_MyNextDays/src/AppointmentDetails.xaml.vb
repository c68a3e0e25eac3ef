' Shows one calendar appointment from the shared list held on MainPage: its title, details, start
' and end, duration, a live countdown or elapsed time, status, account, location and attendees.
' The constructor builds the app bar buttons. OnNavigatedTo picks the display strings for
' MainPage.Kultur, starts a one-second DispatcherTimer and calls ShowTimedata. OnTimerTick then
' refreshes the clock every second and the appointment text at each full minute. ShowTimedata
' reads MainPage.ListApp and writes its position back into MainPage.mySelectedItemIndex; the
' previous/next handlers move that index through MainPage.myList, wrapping at both ends, and call
' it again. The remaining handlers hand off to the week pivot, the main page, a map search or an
' e-mail draft.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.UserData
Imports Microsoft.Phone.Tasks

Partial Public Class AppointmentDetails
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Set from the shown appointment's location by ShowTimedata and used as the search term by the
    ''' map button; it keeps its last value when an appointment has no location.
    ''' </summary>
    Public strLocation As String

    ''' <summary>
    ''' The appointment currently on screen, taken from MainPage.ListApp each time ShowTimedata
    ''' runs; Week_Click and Month_Button_Click read it, so it is Nothing until ShowTimedata has
    ''' assigned it.
    ''' </summary>
    Dim selectedApp As Appointment

    ''' <summary>
    ''' These start with English values. The constructor sets txtDetailsLabel, txtWeeklyEvent,
    ''' txtEventList and txtAlarmLast, and OnNavigatedTo sets most of the others on every visit;
    ''' txtUpcomingIn is never reassigned, so it keeps this value in every culture.
    ''' </summary>
    Dim txtDetailsLabel As String = "Details:"
    Dim txtStartsAt As String = "starts at"
    ''' <summary>
    ''' Unit labels begin with a space so they can follow a number directly, as when 2 &amp;
    ''' txtHours gives "2 hours".
    ''' </summary>
    Dim txtDay As String = " day"
    Dim txtDays As String = " days"
    Dim txtHours As String = " hours"
    Dim txtHour As String = " hour"
    Dim txtMinutes As String = " minutes"
    Dim txtMinute As String = " minute"
    ''' <summary>
    ''' ShowTimedata uses txtNoEvent, txtBusy, txtDeleted and txtChanged as the labels for the Free,
    ''' Busy, OutOfOffice and Tentative statuses.
    ''' </summary>
    Dim txtNoEvent As String = "No event"
    Dim txtDeleted As String = "deleted"
    Dim txtChanged As String = "changed"
    Dim txtCreatedOn As String = "adcreated on: "
    Dim txtLocation As String = "Location: "
    Dim txtStatus As String = "Status: "
    Dim txtBusy As String = "Busy"
    Dim txtParticipants As String = "Participants:"
    Dim txtAndLater As String = " and later"
    Dim txtUpcomingIn As String = "upcoming in"
    Dim txtWeeklyEvent As String = "Weekly Event"
    ''' <summary>
    ''' ChrW(13) puts a carriage return between the two words of this label.
    ''' </summary>
    Dim txtEventList As String = "Event" & ChrW(13) & "list"
    ''' <summary>
    ''' Label placed before the account name in ShowTimedata.
    ''' </summary>
    Dim txtFrame As String = "rim: "
    Dim txtPrivateEvent As String = "Private Event"
    Dim txtAlarmLast As String = "Alarm last raised in: "

    ''' <summary>
    ''' The clock timer, made on the first visit. OnNavigatedTo starts it, OnNavigatedFrom stops it.
    ''' </summary>
    Dim Timer As Windows.Threading.DispatcherTimer

    ''' <summary>
    ''' Builds the three app bar buttons, taking their texts from MainPage.Kultur. Me.ApplicationBar
    ''' must already exist when this runs, because the buttons are added to it directly. The texts
    ''' chosen here stay fixed for the life of this page instance, unlike the strings OnNavigatedTo
    ''' refreshes on each visit.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim WeekButton As ApplicationBarIconButton
        Dim NextButton As ApplicationBarIconButton
        Dim LastButton As ApplicationBarIconButton

        Dim NextButtonText As String = "next" 'Tool tip of next button
        Dim LastButtonText As String = "last" 'Tool tip of last button

        ' Only these labels are chosen at construction time; an unknown culture falls into Case
        ' Else and keeps the English texts.
        Select Case MainPage.Kultur
            Case "de-DE"  '-------------------- German ---------------------------
                txtDetailsLabel = "Details:"
                txtWeeklyEvent = "W" & ChrW(246) & "chentlicher Termin"
                txtEventList = "Termin-" & ChrW(13) & "liste"
                NextButtonText = "n" & ChrW(228) & "chste"
                LastButtonText = "vorherige"
                txtAlarmLast = "Wecker zuletzt in: "
            Case "en-GB"   '-------------------- English ---------------------------
                txtDetailsLabel = "Details:"
                txtWeeklyEvent = "Weekly Event"
                NextButtonText = "next"
                LastButtonText = "last"
                txtAlarmLast = "Alarm last raised in: "
                txtEventList = "Event" & ChrW(13) & "list"
            Case "fr-FR" '-------------------French-------------------------
                txtDetailsLabel = "Details:"
                txtWeeklyEvent = "Marcaci" & ChrW(243) & "n Semanal: "
                NextButtonText = "suivant"
                LastButtonText = "anterior"
                txtAlarmLast = "Alarm last raised in: "
                txtEventList = "Lista de" & ChrW(13) & "eventos"
            Case "it-IT" '--------------------------- Italian------------------------
                txtDetailsLabel = "Details:"
                txtWeeklyEvent = "Weekly Event"
                txtEventList = "Event" & ChrW(13) & "list"
                NextButtonText = "next"
                LastButtonText = "previous"
                txtAlarmLast = "Alarm last raised in: "
            Case Else
                txtDetailsLabel = "Details:"
                txtWeeklyEvent = "Weekly Event"
                txtEventList = "Event" & ChrW(13) & "list"
                NextButtonText = "next"
                LastButtonText = "last"
                txtAlarmLast = "Alarm last raised in: "
        End Select

        '------- Week Button ---------

        WeekButton = New ApplicationBarIconButton(New Uri("/Assets/back.png", UriKind.Relative)) With {.Text = txtWeeklyEvent}
        ' Each button is added to the bar and then wired to its handler.
        Me.ApplicationBar.Buttons.Add(WeekButton)
        AddHandler WeekButton.Click, AddressOf Week_Click

        '------- next Button ---------

        NextButton = New ApplicationBarIconButton(New Uri("/Assets/next.png", UriKind.Relative)) With {.Text = NextButtonText}
        Me.ApplicationBar.Buttons.Add(NextButton)
        ' NextButton calls NextApp, which moves to the lower index in MainPage.myList; LastButton
        ' calls LastApp, which moves to the higher index.
        AddHandler NextButton.Click, AddressOf NextApp

        '------- Last Button ---------

        LastButton = New ApplicationBarIconButton(New Uri("/Assets/last.png", UriKind.Relative)) With {.Text = LastButtonText}
        Me.ApplicationBar.Buttons.Add(LastButton)
        AddHandler LastButton.Click, AddressOf LastApp
        '----------------------------------------------------------------

        CType(ApplicationBar.Buttons(0), ApplicationBarIconButton).Text = txtEventList 'replace button text

    End Sub

    ''' <summary>
    ''' Runs on every arrival at the page, so a change of MainPage.Kultur takes effect here for the
    ''' body strings. After the switch it makes sure the timer exists and is running, then renders
    ''' the appointment at once instead of waiting for the first full minute.
    ''' </summary>
    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)

        'Translate into set Culture

        Select Case MainPage.Kultur
            ' Each Case assigns the same set of fields. A string added to one culture must be
            ' added to all of them, or in the other cultures that field keeps whatever the
            ' previous visit left.
            Case "de-DE"  '-------------------- German ---------------------------
                txtStartsAt = "Start um"
                txtDay = " Tag"
                txtDays = " Tage"
                txtHours = " Stunden"
                txtHour = " Stunde"
                txtMinutes = " Minuten"
                txtMinute = " Minute"
                txtNoEvent = "Kein Event"
                txtDeleted = "gel" & ChrW(246) & "scht"
                txtChanged = "ge" & ChrW(228) & "ndert"
                txtCreatedOn = "angelegt am: "
                txtLocation = "Ort: "
                txtStatus = "Status: "
                txtBusy = "Gebucht"
                txtParticipants = "Teilnehmer:"
                txtAndLater = " und sp" & ChrW(228) & "ter"
                txtWeeklyEvent = "W" & ChrW(246) & "chentlicher Termin"
                txtFrame = "Rahmen: "
                txtPrivateEvent = "Privater Termin"
            Case "en-GB"   '-------------------- English ---------------------------
                txtStartsAt = "starts at"
                txtDay = " day"
                txtDays = " days"
                txtHours = " hours"
                txtHour = " hour"
                txtMinutes = " minutes"
                txtMinute = " minute"
                txtNoEvent = "No event"
                txtDeleted = "deleted"
                txtChanged = "changed"
                txtCreatedOn = "adcreated on: "
                txtLocation = "Location: "
                txtStatus = "Status: "
                txtBusy = "Busy"
                txtParticipants = "Participants:"
                txtAndLater = " and later"
                txtWeeklyEvent = "Weekly Event"
                txtFrame = "rim: "
                txtPrivateEvent = "Private Event"
            Case "fr-FR" '-------------------French-------------------------
                txtStartsAt = "commence "
                txtDay = " dia"
                txtDays = " dias"
                txtHours = " horas"
                txtHour = " hora"
                txtMinutes = " minutos"
                txtMinute = " minuto"
                txtNoEvent = "Sem entrada"
                txtDeleted = "apagada"
                txtChanged = "modificada"
                txtCreatedOn = "agendado: "
                txtLocation = "Emplacement: "
                txtStatus = "Estado: "
                txtBusy = "Occup" & ChrW(233)
                txtParticipants = "Participantes: "
                txtAndLater = " y mas "
                txtWeeklyEvent = "Marcaci" & ChrW(243) & "n Semanal: "
                txtFrame = "Fecha"
                txtPrivateEvent = "Private Event"
            Case "it-IT" '--------------------------- Italian------------------------
                txtStartsAt = "Orario"
                txtDay = " day"
                txtDays = " days"
                txtHours = " hours"
                txtHour = " hour"
                txtMinutes = " minutes"
                txtMinute = " minute"
                txtNoEvent = "No event"
                txtDeleted = "deleted"
                txtChanged = "changed"
                txtCreatedOn = "adc reated on: "
                txtLocation = "Luogo: "
                txtStatus = "Status: "
                txtBusy = "Occupato"
                txtParticipants = "Participants:"
                txtAndLater = " and later"
                txtWeeklyEvent = "Weekly Event"
                txtFrame = "Dal"
                txtPrivateEvent = "Private Event"
            Case Else
                txtStartsAt = "starts at"
                txtDay = " day"
                txtDays = " days"
                txtHours = " hours"
                txtHour = " hour"
                txtMinutes = " minutes"
                txtMinute = " minute"
                txtNoEvent = "No event"
                txtDeleted = "deleted"
                txtChanged = "changed"
                txtCreatedOn = "adcreated on: "
                txtLocation = "Location: "
                txtStatus = "Status: "
                txtBusy = "Busy"
                txtParticipants = "Participants:"
                txtAndLater = " and later"
                txtWeeklyEvent = "Weekly Event"
                txtFrame = "rim: "
                txtPrivateEvent = "Private Event"
        End Select

        ' The timer and its Tick handler are created only once per page instance. Repeated visits
        ' reuse them and do not attach the handler again, which would run OnTimerTick more than
        ' once per tick.
        If Timer Is Nothing Then
            Timer = New Windows.Threading.DispatcherTimer 'Define Timer
            Timer.Interval = System.TimeSpan.FromSeconds(1) 'Set interval to 1 second so that time is updated of the screen

            ' Add event handler see "Sub OnTimerTick()"
            AddHandler Timer.Tick, AddressOf OnTimerTick
        End If

        Timer.Start()

        ' Renders immediately, so the page shows data before the first tick that lands on second
        ' zero.
        ShowTimedata()
    End Sub

    ''' <summary>
    ''' Stops the clock while the page is not shown; OnNavigatedTo starts it again.
    ''' </summary>
    Protected Overrides Sub OnNavigatedFrom(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        ' Timer is always set here, since OnNavigatedTo creates it before the page can be left.
        MyBase.OnNavigatedFrom(e)
        Timer.Stop()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, as DispatcherTimer ticks do, so it can write to controls directly.
    ''' The clock text changes on every tick, but the full ShowTimedata pass runs only on ticks that
    ''' land in second zero, about once a minute. That is enough because the countdown texts go no
    ''' finer than minutes.
    ''' </summary>
    Public Sub OnTimerTick() 'called every second to update the time on the screen

        txtUhr.Text = System.DateTime.Now.ToString("HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)

        Dim sekunde As Integer = System.DateTime.Now.Second

        If sekunde = 0 Then 'Update event time every minute to ensure a valid remaining time.
            ShowTimedata()
        End If

    End Sub

    ''' <summary>
    ''' Fills every field of the page from MainPage.ListApp. It first finds that appointment's
    ''' position in MainPage.myList, then picks one of three layouts by the appointment's length:
    ''' exactly one day starting at midnight, a day or more, or under a day. Each layout also writes
    ''' a remaining, elapsed or upcoming text into txtRemtime, depending on where now falls. Any
    ''' exception is swallowed by the outer Try, and controls not yet reached keep their previous
    ''' content.
    ''' </summary>
    Private Sub ShowTimedata() 'Shows appointments time information with the remaining time to the event.

        Dim start_till_end_format As String = Nothing 'Is used to add a text as requested "starts at" or "ends at"

        ' Hidden first; each branch below shows it only when it writes text for it, so a countdown
        ' from the previous appointment is not left showing.
        txtRemtime.Visibility = Visibility.Collapsed

        Try
            Dim dateFormat As String 'date to next appointment/event

            ' Both branches do the same thing: they take MainPage.ListApp and look it up in
            ' MainPage.myList by subject, start and end.
            If MainPage.mySelectedItemIndex >= 0 Then 'if is selected in the list of appointments/events

                selectedApp = MainPage.ListApp

                Try
                    ' The first entry matching all three values wins, so with duplicates the index
                    ' points at the earliest one; when none matches, the index keeps its old
                    ' value. VB's And evaluates all three comparisons every time.
                    For Each App_item As Appointment In MainPage.myList ' Loop to find selected index

                        If App_item.Subject = selectedApp.Subject And App_item.StartTime = selectedApp.StartTime And App_item.EndTime = selectedApp.EndTime Then

                            MainPage.mySelectedItemIndex = MainPage.myList.IndexOf(App_item)
                            Exit For

                        End If

                    Next
                Catch
                    ' Any failure during the search, such as myList or ListApp being Nothing,
                    ' resets the index to the first entry. A Nothing ListApp also makes the title
                    ' line below throw, which the outer Try swallows.
                    MainPage.mySelectedItemIndex = 0

                End Try

            Else

                selectedApp = MainPage.ListApp
                Try
                    For Each App_item As Appointment In MainPage.myList ' Loop to find selected index

                        If App_item.Subject = selectedApp.Subject And App_item.StartTime = selectedApp.StartTime And App_item.EndTime = selectedApp.EndTime Then

                            MainPage.mySelectedItemIndex = MainPage.myList.IndexOf(App_item)
                            Exit For

                        End If

                    Next
                Catch
                    MainPage.mySelectedItemIndex = 0

                End Try

            End If

            ' The subject is written first and replaced by txtPrivateEvent for private
            ' appointments, so a private subject does not stay on screen.
            Appointment.Text = selectedApp.Subject 'Main title

            If selectedApp.IsPrivate = True Then 'Write Title. If private event
                Appointment.Text = txtPrivateEvent

            End If


            lblDetails.Text = txtDetailsLabel


            ' With no details, the placeholder "..." is written and the visibility is left as it
            ' was.
            If selectedApp.Details IsNot Nothing Then 'Get some information as to the event if there are any

                Details.Text = selectedApp.Details
                Details.Visibility = Visibility.Visible
            Else
                Details.Text = "..."

            End If

            ' The date; the 24-hour time ("HH:mm") is added after it where needed. For a start on
            ' 5 March 2024 at 14:30 the lines below give "Tue. 05.03.2024 14:30".
            dateFormat = "ddd. dd.MM.yyyy"

            ' An end before the start skips all date and countdown text. The Else at the bottom
            ' then clears and hides the end and countdown lines, while Starttime keeps its
            ' previous text.
            If selectedApp.EndTime >= selectedApp.StartTime Then

                ' span is the appointment's length; its Days, Hours and Minutes parts choose the
                ' layout and build the duration in brackets.
                Dim span As TimeSpan = selectedApp.EndTime - selectedApp.StartTime
                If span.Days > 0 Then

                    ' An entry lasting exactly one day from midnight; every other span of a day or
                    ' more takes the Else branch.
                    If span.Days = 1 And (span.Hours = 0 And span.Minutes = 0) And selectedApp.StartTime = selectedApp.StartTime.Date Then

                        Starttime.Text = selectedApp.StartTime.ToString(dateFormat)

                        If selectedApp.StartTime.Hour > 0 Or selectedApp.StartTime.Minute > 0 Then

                            Starttime.Text = Starttime.Text & " " & selectedApp.StartTime.ToString("HH:mm")
                        End If

                        ' In this layout the end line shows the starts-at label instead of an end
                        ' date, and the countdown to the start goes into txtRemtime.
                        Endtime.Text = txtStartsAt

                        ' span2 is negative once the start has passed. The text is still built in
                        ' that case but stays hidden because of the check at the end of this
                        ' branch.
                        Dim span2 As TimeSpan = selectedApp.StartTime - System.DateTime.Now

                        txtRemtime.Text = Nothing

                        ' Days, hours and minutes are appended in turn. Hours and minutes are
                        ' added only when non-zero, and parts are joined with " und " when there
                        ' is something on both sides. txtRemtime.Text was just cleared, so the
                        ' txtRemtime.Text term in the day cases adds nothing.
                        Select Case span2.Days
                            Case 0

                                txtRemtime.Text = txtUpcomingIn 'Upcoming in "xxx"

                            Case 1

                                txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span2.Days & txtDay
                            Case Else

                                txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span2.Days & txtDays
                        End Select

                        If span2.Days > 0 And span2.Hours > 0 Then

                            txtRemtime.Text = txtRemtime.Text & " und "
                        End If

                        Select Case span2.Hours
                            Case 0

                            Case 1

                                txtRemtime.Text = txtRemtime.Text & span2.Hours & txtHour

                            Case Else
                                txtRemtime.Text = txtRemtime.Text & span2.Hours & txtHours
                        End Select

                        If (span2.Days > 0 Or span2.Hours > 0) And span2.Minutes > 0 Then

                            txtRemtime.Text = txtRemtime.Text & " und "
                        End If

                        Select Case span2.Minutes
                            Case 0

                            Case Else
                                txtRemtime.Text = txtRemtime.Text & span2.Minutes & txtMinutes

                        End Select

                        ' TotalSeconds is turned into a string and parsed back as a Single, both
                        ' in the current culture; the countdown becomes visible only when the
                        ' start is now or later.
                        If Not Single.Parse(CStr(span2.TotalSeconds)) < 0 Then

                            txtRemtime.Visibility = Visibility.Visible

                        End If

                    Else

                        ' Layout for a day or more that is not a single midnight-to-midnight day.
                        ' The start line gets the date, plus the time when it is not midnight. The
                        ' end line gets a dash, the last date, an optional end time and the
                        ' duration in brackets.
                        span = selectedApp.EndTime - selectedApp.StartTime

                        start_till_end_format = selectedApp.StartTime.ToString(dateFormat)

                        If selectedApp.StartTime.Hour > 0 Or selectedApp.StartTime.Minute > 0 Then

                            start_till_end_format = start_till_end_format & " " & selectedApp.StartTime.ToString("HH:mm")
                        End If

                        Starttime.Text = start_till_end_format

                        ' Example: an all-day entry ending at midnight on 8 March shows the date
                        ' of 7 March on its end line.
                        If selectedApp.IsAllDayEvent = True Then

                            start_till_end_format = "- " & selectedApp.EndTime.AddDays(-1).ToString(dateFormat) 'AddDays(-1) so the last date is always shown
                        Else
                            start_till_end_format = "- " & selectedApp.EndTime.ToString(dateFormat) 'just shows the endtime
                        End If

                        ' Private entries that start exactly at midnight and end in hour zero are
                        ' treated like all-day ones: their end date also moves back a day,
                        ' replacing the end text built just above.
                        If selectedApp.IsPrivate = True Then 'Private Event
                            If selectedApp.StartTime.Hour = 0 And selectedApp.StartTime.Minute = 0 And selectedApp.StartTime.Second = 0 Then 'It is like an allday event
                                If selectedApp.EndTime.Hour = 0 Then  'if endtime hour = 0 then show the day before
                                    start_till_end_format = "- " & selectedApp.EndTime.AddDays(-1).ToString(dateFormat)
                                End If
                            End If


                        End If


                        ' The end time is added when either end is off midnight. So an entry from
                        ' 5 March 10:00 to 7 March 00:00 ends its line with the end date followed
                        ' by 00:00 rather than the bare date.
                        If selectedApp.StartTime.Hour > 0 Or selectedApp.StartTime.Minute > 0 Or selectedApp.EndTime.Hour > 0 Or selectedApp.EndTime.Minute > 0 Then
                            start_till_end_format = start_till_end_format & " " & selectedApp.EndTime.ToString("HH:mm")
                        End If

                        Endtime.Text = start_till_end_format

                        ' Endtime.Text and the local variable hold the same value at this point,
                        ' so the bracket is appended to the full end line.
                        start_till_end_format = Endtime.Text & " ("

                        ' Example: 5 March 10:00 to 7 March 12:30 gives span = 2 days 2 hours 30
                        ' minutes. The Case Else paths for days, hours and minutes then append "
                        ' (2 days 2 hours 30 minutes)" after the end text. Case 1 differs only in
                        ' using the singular day label, and every inner branch closes the bracket.
                        Select Case span.Days
                            Case 1
                                start_till_end_format = start_till_end_format & span.Days.ToString & txtDay

                                Select Case span.Hours
                                    Case 0

                                        Select Case span.Minutes
                                            Case 0

                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"
                                        End Select
                                    Case 1
                                        Select Case span.Minutes
                                            Case 0
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHour
                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHour
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"
                                        End Select
                                    Case Else
                                        Select Case span.Minutes
                                            Case 0
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"
                                        End Select
                                End Select

                            Case Else

                                start_till_end_format = start_till_end_format & span.Days.ToString & txtDays

                                Select Case span.Hours
                                    Case 0

                                        Select Case span.Minutes
                                            Case 0

                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"
                                        End Select
                                    Case 1
                                        Select Case span.Minutes
                                            Case 0
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHour

                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHour
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"

                                        End Select
                                    Case Else
                                        Select Case span.Minutes
                                            Case 0
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & ")"
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span.Hours.ToString & txtHours
                                                start_till_end_format = start_till_end_format & " " & span.Minutes.ToString & txtMinutes
                                                start_till_end_format = start_till_end_format & ")"
                                        End Select
                                End Select
                        End Select

                        ' The complete end line, dates plus duration, is written in one step.
                        Endtime.Text = start_till_end_format

                        ' Three cases follow: an ended appointment gets an elapsed text, a running
                        ' one the time left, and one not yet started an upcoming text; in this
                        ' layout all three make txtRemtime visible.
                        If selectedApp.StartTime < System.DateTime.Now Then ' Finding out if appointment is in progress, started before now

                            If System.DateTime.Now > selectedApp.EndTime Then ' Finding out if appointment is elapsed

                                'Elapsed time
                                Dim strElapsed As String = "- "
                                ' span3 counts from the end to now. On day 0 either the hours or
                                ' the minutes are shown, not both; on day 1 the hours follow the
                                ' day; from day 2 on only the day count appears.
                                Dim span3 As TimeSpan = System.DateTime.Now - selectedApp.EndTime

                                Select Case span3.Days
                                    Case 0

                                        Select Case span3.Hours
                                            Case 0
                                                strElapsed = strElapsed & span3.Minutes.ToString & txtMinutes
                                            Case Is > 0
                                                strElapsed = strElapsed & span3.Hours.ToString & txtHours
                                        End Select
                                    Case 1
                                        strElapsed = strElapsed & span3.Days.ToString & txtDay

                                        Select Case span3.Hours
                                            Case 0
                                                strElapsed = strElapsed & " " & span3.Hours.ToString & txtHour
                                            Case Is > 0
                                                strElapsed = strElapsed & " " & span3.Hours.ToString & txtHours
                                        End Select

                                    Case Is > 1

                                        strElapsed = strElapsed & span3.Days.ToString & txtDays
                                End Select

                                ' For an end 3 hours 20 minutes ago the line reads "- 3 hours", a
                                ' space and then txtAlarmLast.
                                strElapsed = strElapsed & " " & txtAlarmLast & " "

                                txtRemtime.Text = strElapsed
                                txtRemtime.Visibility = Visibility.Visible

                            Else 'Appointment is currently in progress between Start Time and End Time
                                'Remaining time
                                Dim span3 As TimeSpan = selectedApp.EndTime - System.DateTime.Now
                                ' The & operator treats the Nothing first value as empty. The
                                ' trailing "" on each line adds nothing.
                                start_till_end_format = Nothing
                                ' Builds the time left as days, hours and minutes, leaving out
                                ' parts that are zero and ending with txtAndLater. For 2 hours 15
                                ' minutes left this gives " 2 hours und 15 minutes and later".
                                ' With under a minute left nothing is appended, and the line is
                                ' shown empty.
                                Select Case span3.Days
                                    Case 0

                                        Select Case span3.Hours
                                            Case 0

                                                If span3.Minutes <> 0 Then

                                                    start_till_end_format = start_till_end_format & " " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End If
                                            Case 1

                                                start_till_end_format = " " & span3.Hours.ToString & txtHour
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""
                                                    Case Else

                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End Select
                                            Case Else

                                                start_till_end_format = " " & span3.Hours.ToString & txtHours
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""
                                                    Case Else
                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End Select
                                        End Select
                                    Case 1

                                        start_till_end_format = " " & span3.Days.ToString & txtDay
                                        Select Case span3.Hours
                                            Case 0
                                                If span3.Minutes <> 0 Then

                                                    start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End If
                                            Case 1
                                                start_till_end_format = start_till_end_format & " " & span3.Hours.ToString & txtHour
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""

                                                    Case Else

                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End Select

                                            Case Else

                                                start_till_end_format = start_till_end_format & " " & span3.Hours.ToString & txtHours
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""
                                                    Case Else
                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""

                                                End Select
                                        End Select

                                    Case Else

                                        start_till_end_format = span3.Days.ToString & txtDays
                                        Select Case span3.Hours
                                            Case 0
                                                Select Case span3.Minutes
                                                    Case 0

                                                    Case Else
                                                        start_till_end_format = start_till_end_format & " " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""

                                                End Select
                                            Case 1
                                                start_till_end_format = start_till_end_format & " " & span3.Hours.ToString & txtHour
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""
                                                    Case Else
                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""

                                                End Select
                                            Case Else
                                                start_till_end_format = start_till_end_format & " " & span3.Hours.ToString & txtHours
                                                Select Case span3.Minutes
                                                    Case 0
                                                        start_till_end_format = start_till_end_format & txtAndLater & ""
                                                    Case Else
                                                        start_till_end_format = start_till_end_format & " und " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                                End Select
                                        End Select
                                End Select

                                txtRemtime.Text = start_till_end_format
                                txtRemtime.Visibility = Visibility.Visible
                            End If
                        Else
                            ' Built like the upcoming text of the one-day layout, except the parts
                            ' are separated by a plain space instead of " und ". For a start 1 day
                            ' 3 hours 10 minutes away it is txtUpcomingIn followed by "1 day 3
                            ' hours 10 minutes".
                            Dim span3 As TimeSpan = selectedApp.StartTime - System.DateTime.Now
                            txtRemtime.Text = Nothing
                            Select Case span3.Days
                                Case 0
                                    txtRemtime.Text = txtUpcomingIn
                                Case 1
                                    txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span3.Days & txtDay
                                Case Else
                                    txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span3.Days & txtDays
                            End Select

                            If span3.Days > 0 And span3.Hours > 0 Then
                                txtRemtime.Text = txtRemtime.Text & " "
                            End If

                            Select Case span3.Hours
                                Case 0
                                Case 1
                                    txtRemtime.Text = txtRemtime.Text & span3.Hours & txtHour
                                Case Else
                                    txtRemtime.Text = txtRemtime.Text & span3.Hours & txtHours
                            End Select

                            If (span3.Days > 0 Or span3.Hours > 0) And span3.Minutes > 0 Then
                                txtRemtime.Text = txtRemtime.Text & " "
                            End If

                            Select Case span3.Minutes
                                Case 0
                                Case Else
                                    txtRemtime.Text = txtRemtime.Text & span3.Minutes & txtMinutes
                            End Select
                            txtRemtime.Visibility = Visibility.Visible
                        End If
                    End If
                    ' The end line is shown in both layouts of a day or more.
                    Endtime.Visibility = Visibility.Visible
                Else

                    ' Under-a-day layout. Only the day of the month is compared, so an entry from
                    ' 23:00 to 01:00 the next morning counts as two days and its start line also
                    ' gets the time.
                    If selectedApp.StartTime.Day = selectedApp.EndTime.Day Then
                        Starttime.Text = selectedApp.StartTime.ToString(dateFormat)
                    Else
                        Starttime.Text = selectedApp.StartTime.ToString(dateFormat) & " " & selectedApp.StartTime.ToString("HH:mm")
                    End If

                    If selectedApp.StartTime.Day = selectedApp.EndTime.Day Then
                        ' Both times use the 24-hour "HH:mm" format, so 13:00 - 15:00 shows as
                        ' "13:00 - 15:00".
                        Endtime.Text = selectedApp.StartTime.ToString("HH:mm") & " - " & selectedApp.EndTime.ToString("HH:mm")
                    Else

                        ' Across midnight, the end line is a dash, the end date, and the end time
                        ' unless it is exactly midnight.
                        start_till_end_format = "- " & selectedApp.EndTime.ToString(dateFormat)

                        If selectedApp.EndTime.Hour > 0 Or selectedApp.EndTime.Minute > 0 Then
                            start_till_end_format = start_till_end_format & " " & selectedApp.EndTime.ToString("HH:mm") 'end-time shown if not zero
                        End If
                        Endtime.Text = start_till_end_format
                    End If

                    ' The duration in brackets comes from span's hours and minutes. For 13:00 to
                    ' 15:30 the end line becomes "13:00 - 15:30 (2 hours 30 minutes)", and a
                    ' 45-minute entry gets " (45 minutes)".
                    If span.Hours < 1 Then
                        Endtime.Text = Endtime.Text & " (" & span.Minutes.ToString & txtMinutes & ")"
                    Else

                        Select Case span.Hours
                            Case 1
                                If span.Minutes > 0 Then
                                    Endtime.Text = Endtime.Text & " (" & span.Hours.ToString & txtHour & " " & span.Minutes.ToString & txtMinutes & ")"
                                Else
                                    Endtime.Text = Endtime.Text & " (" & span.Hours.ToString & txtHour & ")"
                                End If
                            Case Is > 1
                                If span.Minutes > 0 Then
                                    Endtime.Text = Endtime.Text & " (" & span.Hours.ToString & txtHours & " " & span.Minutes.ToString & txtMinutes & ")"
                                Else
                                    Endtime.Text = Endtime.Text & " (" & span.Hours.ToString & txtHours & ")"
                                End If
                        End Select
                    End If

                    Endtime.Visibility = Visibility.Visible


                    ' Same split into elapsed, running and upcoming as in the layout for a day or
                    ' more.
                    If selectedApp.StartTime < System.DateTime.Now Then ' Finding out if appointment is in progress, started before now

                        If System.DateTime.Now > selectedApp.EndTime Then ' Finding out if appointment is elapsed
                            'Elapsed time
                            Dim strElapsed As String = "- "
                            ' The elapsed text is built exactly as in the layout for a day or
                            ' more.
                            Dim span3 As TimeSpan = System.DateTime.Now - selectedApp.EndTime

                            Select Case span3.Days
                                Case 0

                                    Select Case span3.Hours
                                        Case 0
                                            strElapsed = strElapsed & span3.Minutes.ToString & txtMinutes
                                        Case Is > 0
                                            strElapsed = strElapsed & span3.Hours.ToString & txtHours
                                    End Select
                                Case 1
                                    strElapsed = strElapsed & span3.Days.ToString & txtDay
                                    Select Case span3.Hours
                                        Case 0
                                            strElapsed = strElapsed & " " & span3.Hours.ToString & txtHour
                                        Case Is > 0
                                            strElapsed = strElapsed & " " & span3.Hours.ToString & txtHours
                                    End Select
                                Case Is > 1

                                    strElapsed = strElapsed & span3.Days.ToString & txtDays
                            End Select

                            strElapsed = strElapsed & " " & txtAlarmLast & " "
                            txtRemtime.Text = strElapsed
                            txtRemtime.Visibility = Visibility.Visible

                        Else
                            'Remaining time
                            Dim span3 As TimeSpan

                            ' The whole entry is under a day, so span3 is too, and only hours and
                            ' minutes are used. With under a minute left the line is hidden; with
                            ' 40 minutes it reads " 40 minutes and later"; with 2 hours 15 minutes
                            ' it reads " 2 hours und 15 minutes and later".
                            span3 = selectedApp.EndTime - System.DateTime.Now

                            start_till_end_format = Nothing

                            If span3.Hours = 0 Then
                                If span3.Minutes > 0 Then
                                    start_till_end_format = start_till_end_format & " " & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                    txtRemtime.Text = start_till_end_format
                                    txtRemtime.Visibility = Visibility.Visible
                                Else
                                    txtRemtime.Visibility = Visibility.Collapsed
                                End If
                            Else
                                start_till_end_format = start_till_end_format & " " & span3.Hours.ToString & txtHours & " und " _
                                & span3.Minutes.ToString & txtMinutes & txtAndLater & ""
                                txtRemtime.Text = start_till_end_format
                                txtRemtime.Visibility = Visibility.Visible
                            End If

                        End If
                    Else
                        ' The upcoming text is built the same way as in the layout for a day or
                        ' more and is always shown.
                        Dim span3 As TimeSpan = selectedApp.StartTime - System.DateTime.Now
                        txtRemtime.Text = Nothing
                        Select Case span3.Days
                            Case 0
                                txtRemtime.Text = txtUpcomingIn
                            Case 1
                                txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span3.Days & txtDay
                            Case Else
                                txtRemtime.Text = txtUpcomingIn & txtRemtime.Text & span3.Days & txtDays
                        End Select

                        If span3.Days > 0 And span3.Hours > 0 Then
                            txtRemtime.Text = txtRemtime.Text & " "
                        End If

                        Select Case span3.Hours
                            Case 0
                            Case 1
                                txtRemtime.Text = txtRemtime.Text & span3.Hours & txtHour
                            Case Else
                                txtRemtime.Text = txtRemtime.Text & span3.Hours & txtHours
                        End Select

                        If (span3.Days > 0 Or span3.Hours > 0) And span3.Minutes > 0 Then
                            txtRemtime.Text = txtRemtime.Text & " "
                        End If

                        Select Case span3.Minutes
                            Case 0
                            Case Else
                                txtRemtime.Text = txtRemtime.Text & span3.Minutes & txtMinutes
                        End Select
                        txtRemtime.Visibility = Visibility.Visible
                    End If
                End If

            Else
                ' Reached when the end lies before the start.
                Endtime.Text = Nothing
                Endtime.Visibility = Visibility.Collapsed
                txtRemtime.Text = Nothing
                txtRemtime.Visibility = Visibility.Collapsed

            End If

            ' Turns the appointment's free/busy status into a label. A status outside the four
            ' cases leaves iStatus Nothing, so the status text shows nothing.
            Dim iStatus As String = Nothing

            Select Case selectedApp.Status 'AppointmentStatus Enumeration
                Case AppointmentStatus.Free
                    iStatus = txtNoEvent
                Case AppointmentStatus.Busy
                    iStatus = txtBusy
                Case AppointmentStatus.OutOfOffice
                    iStatus = txtDeleted
                Case AppointmentStatus.Tentative
                    iStatus = txtChanged
            End Select

            lblStatus.Text = txtStatus
            Status.Text = iStatus

            lblAcc.Text = txtFrame
            ' A Nothing Account would throw here, and the outer Try would then skip location and
            ' attendees.
            Account.Text = selectedApp.Account.Name.ToString 'Account (e.g ICloud is shown to remind if alarm or not)
            lblLocation.Text = txtLocation

            ' The map button appears only when there is a location. strLocation is written only
            ' here, so while the button is hidden it still holds the previous appointment's place.
            If selectedApp.Location IsNot Nothing Then  'if there is any location save to txtBlock
                Location.Text = selectedApp.Location
                strLocation = selectedApp.Location.ToString
                btnBingMaps.Visibility = Visibility.Visible
            Else
                Location.Text = "..."
                btnBingMaps.Visibility = Visibility.Collapsed
            End If

            lblAtt.Text = txtParticipants 'Attendees

            ' The participants label is shown only when the appointment has at least one attendee.
            If selectedApp.Attendees.Any() Then
                lblAtt.Visibility = Visibility.Visible
            Else
                lblAtt.Visibility = Visibility.Collapsed
            End If

            ' Setting the DataContext to the whole appointment lets the list's bindings pick its
            ' members; Attendees_SelectionChanged expects each selected item to be an Attendee.
            lstAttendees.DataContext = selectedApp


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the map app on the location text at zoom level 20 and does nothing when the location
    ''' is Nothing or "Not available". VB compares Nothing as an empty string in &lt;&gt;, so the
    ''' non-short-circuit And cannot throw there. Any error from the task is swallowed.
    ''' </summary>
    Private Sub btnBingMaps_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        Dim search As New BingMapsTask

        Try

            If strLocation <> "Not available" And strLocation IsNot Nothing Then
                search.SearchTerm = strLocation
                search.ZoomLevel = 20.0
                search.Show()
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Goes back only when the journal has an entry, so GoBack is never called with nothing to
    ''' return to.
    ''' </summary>
    Private Sub Back_click(ByVal sender As Object, ByVal e As EventArgs) 'back to AppointmentList page
        If NavigationService.CanGoBack Then

            NavigationService.GoBack()
        End If
    End Sub


    ''' <summary>
    ''' Finds which week of the week pivot holds the appointment, counting from the first day of the
    ''' week that contains MainPage.UserDataStart, which is week 1. Example: a first day of 4 March
    ''' at midnight and a start of 20 March 10:00 give 16 whole days; 16 / 7 is about 2.29, floored
    ''' to 2, plus 1, so DirektWeek is 3.
    ''' </summary>
    Private Sub Week_Click(ByVal sender As Object, ByVal e As EventArgs) 'go to the week view of the appointment

        ' Only the date part is kept, so this is midnight of that first day of the week.
        Dim App_Date As Date = PivotWeek.FirstDayOfWeek(MainPage.UserDataStart)

        Dim tmpDate As Date = App_Date.Date

        ' Only the whole Days of this difference are used.
        Dim myTmpTime As TimeSpan = selectedApp.StartTime - tmpDate

        ' VB's / on integers gives a Double, so Math.Floor does the rounding down and CInt only
        ' converts the result.
        MainPage.DirektWeek = CInt(Math.Floor(myTmpTime.Days / 7) + 1)

        ' MainPage.lastItem is reset to 0 as part of the hand-off to the week view.
        MainPage.lastItem = 0

        NavigationService.Navigate(New Uri("/PivotWeek.xaml", UriKind.Relative))

    End Sub

    ''' <summary>
    ''' Moves to the next entry of MainPage.myList, wrapping from the last back to the first, then
    ''' re-renders. ShowTimedata searches the list again by subject, start and end, so with
    ''' duplicate entries the index settles on the first of them.
    ''' </summary>
    Private Sub LastApp(ByVal sender As Object, ByVal e As EventArgs)

        Try
            If MainPage.mySelectedItemIndex < MainPage.myList.Count - 1 Then

                MainPage.mySelectedItemIndex += 1

                MainPage.ListApp = MainPage.myList(MainPage.mySelectedItemIndex)

                ShowTimedata()

            Else

                ' With an empty list Count - 1 is -1, so this branch runs and myList(0) throws.
                ' The Catch swallows it, the page stays as it was, and the index is left at 0.
                MainPage.mySelectedItemIndex = 0
                MainPage.ListApp = MainPage.myList(MainPage.mySelectedItemIndex)
                ShowTimedata()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of LastApp going backwards: from the first entry it wraps to the last. Starting at
    ''' index 0 with an empty list, the index becomes -1 and the lookup throws into the empty Catch.
    ''' </summary>
    Private Sub NextApp(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If MainPage.mySelectedItemIndex > 0 Then

                MainPage.mySelectedItemIndex -= 1
                MainPage.ListApp = MainPage.myList(MainPage.mySelectedItemIndex)

                ShowTimedata()

            Else
                MainPage.mySelectedItemIndex = MainPage.myList.Count - 1

                MainPage.ListApp = MainPage.myList(MainPage.mySelectedItemIndex)

                ShowTimedata()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tapping an attendee opens an e-mail draft to their address with a fixed subject. Resetting
    ''' SelectedIndex to -1 clears the selection so the same person can be tapped again. That reset
    ''' raises SelectionChanged once more, and the -1 check makes the second call do nothing.
    ''' </summary>
    Private Sub Attendees_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstAttendees.SelectionChanged
        Try


            If lstAttendees.SelectedIndex > -1 Then

                Dim email As Attendee = DirectCast(lstAttendees.SelectedItem, Attendee)
                Dim emailTask As New EmailComposeTask

                emailTask.To = email.EmailAddress
                emailTask.Body = Nothing
                emailTask.Subject = "Enter your message"
                emailTask.Show()
            End If
            lstAttendees.SelectedIndex = -1
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Passes the appointment's date at midnight to MainPage.StartTag and navigates forward to
    ''' MainPage.xaml, adding a journal entry rather than going back.
    ''' </summary>
    Private Sub Month_Button_Click(ByVal sender As Object, ByVal e As EventArgs) 'back to AppointmentList page but go to Month
        MainPage.StartTag = selectedApp.StartTime.Date
        NavigationService.Navigate(New Uri("/MainPage.xaml", UriKind.Relative))

    End Sub

    ''' <summary>
    ''' The hold gesture on the title panel has an empty handler, so holding it does nothing.
    ''' </summary>
    Private Sub TitlePanel_Hold(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles TitlePanel.Hold

    End Sub

End Class
