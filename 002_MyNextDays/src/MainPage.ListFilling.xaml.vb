' Turns calendar appointments into styled rows for the main page's lists and keeps the page
' refreshed. Listefüllen walks the given appointments in order and works out a label, a duration
' class and an account colour for each. For the three day-based lists it can also add a separator
' line and a day header, and it then appends a grid row whose Tag holds the Appointment.
' ListSelectionChanged reads that Tag back, stores it in ListApp and navigates to the details
' page. OnTimerTick re-reads the calendar on ticks at second 0 of minutes ending in 0, and
' rewrites the end-date captions on every tick.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.UserData

Partial Public Class MainPage
    Inherits PhoneApplicationPage


    'Kalender Konten
    'Termine
    Public Sub Listefüllen(ByVal lb As ListBox, ByVal curList As List(Of Appointment))
        ' Appends one ListBoxItem per appointment to lb, so items already in lb stay and a refill
        ' needs the list emptied first. ColumnWidth is the pixel width of the left grid column
        ' that holds the coloured marker.
        Dim ColumnWidth As Integer = 30
        Dim SiCo As SolidColorBrush = Nothing
        Dim hm As String
        Dim test As Date
        Dim dFormat As String
        Dim isAllDat As Boolean = False
        Dim numDays As Integer = 0
        dFormat = "dd.MM.yyyy"
        ' test holds the last day that got a header. Starting at StartDatum.Date means
        ' appointments on that first day get no header, and the first header is written for the
        ' first later day.
        test = StartDatum.Date

        hm = "HH:mm"
        Dim privattext As String
        Dim etikett As String
        Dim vergangen As Boolean = False
        ' Private appointments show this resource text instead of their subject and location.
        privattext = AppResources.sPrivat
        Dim LBi As ListBoxItem
        For Each App As Appointment In curList
            Dim sStartDate As String = Nothing
            Dim sEndDate As String = Nothing
            Dim sStartDatum As String
            Dim sEndDatum As String
            ' Example: 09:00 to 09:00 the next day gives Days = 1, while 09:00 to 17:00 gives Days
            ' = 0.
            Dim dauer As TimeSpan = (App.EndTime - App.StartTime)
            ' Whole days only, so an entry shorter than 24 hours gives 0 and takes the under-a-day
            ' branch below.
            numDays = dauer.Days
            If AccountsFarbe Then
                ' SiCo is reset per appointment, so an account with no match gets the standard
                ' week colour, as unused account slots do.
                SiCo = colorWeekStandard
                For a As Integer = 1 To numAccounts
                    ' Accounts are matched by name over slots 1 to numAccounts, and the first
                    ' match wins.
                    If App.Account.Name = AccountName(a) Then
                        SiCo = AccountColor(a)
                        Exit For
                    End If
                Next
            End If

            If App.IsPrivate Then
                etikett = privattext
            Else
                ' The label is the subject, followed by the location in brackets when there is
                ' one, e.g. "Meeting (Room 4)".
                etikett = App.Subject
                If App.Location IsNot Nothing Then
                    etikett = etikett + " (" + App.Location + ")"
                End If
            End If
            ' isAllDat is declared outside the loop, so it must be reset here or an earlier
            ' appointment's value would carry over.
            isAllDat = False

            If dauer.Days > 0 Then
                ' An entry lasting exactly one day from midnight counts as all-day even when
                ' IsAllDayEvent is not set.
                If dauer.Days = 1 And dauer.Hours = 0 And dauer.Minutes = 0 And App.StartTime = App.StartTime.Date Then
                    isAllDat = True
                End If
            End If

            If numDays > 0 Then
                ' And binds tighter than Or, so this reads (numDays = 1 And IsAllDayEvent) Or
                ' isAllDat. A three-day all-day event has numDays 3 and falls to the Else branch.
                If numDays = 1 And App.IsAllDayEvent Or isAllDat Then
                    sStartDate = AppResources.sGanztägig + etikett
                Else
                    If App.IsAllDayEvent Then
                        ' The end of an all-day event is taken as the midnight after its last day,
                        ' so one day is subtracted. A two-day all-day event ending at 00:00 on the
                        ' third day therefore shows the second day's date.
                        sEndDate = App.EndTime.AddDays(-1).ToString(dFormat)
                        sStartDate = AppResources.sBis + sEndDate
                    Else
                        sEndDate = App.EndTime.ToString(dFormat)
                        sStartDate = AppResources.sBis + sEndDate
                        ' The time is added only when the end is not exactly midnight. An end at
                        ' 17:30 gives the date plus " 17:30", and an end at 00:00 gives the date
                        ' alone.
                        If App.EndTime.Hour > 0 Or App.EndTime.Minute > 0 Then
                            sEndDate = sEndDate + " " + App.EndTime.ToString(hm)
                            sStartDate = sStartDate + " " + App.EndTime.ToString(hm)
                        End If
                    End If
                End If
            Else
                Dim dauerSpan As TimeSpan = New TimeSpan()
                dauerSpan = App.EndTime - App.StartTime
                ' diffSpan is the time from midnight of the end day to the end. If the duration is
                ' longer, the appointment began on an earlier day. Example: 22:00 to 01:00 is 180
                ' minutes against 60, giving sTageslänge. 09:00 to 10:30 is 90 minutes against
                ' 630, giving "09:00 - 10:30".
                Dim diffSpan As TimeSpan = App.EndTime - App.EndTime.Date
                If dauerSpan.TotalMinutes > diffSpan.TotalMinutes Then
                    sStartDate = AppResources.sTageslänge
                Else
                    sEndDate = App.StartTime.ToString(hm) + " - " + App.EndTime.ToString(hm)
                    sStartDate = sEndDate
                End If
            End If

            ' The end is compared with the clock at fill time, so a row that ends later stays
            ' undimmed until the list is rebuilt.
            If App.EndTime < DateTime.Now Then
                vergangen = True
            Else
                vergangen = False
            End If

            ' These two strings fill the second and third rows of every layout below.
            sStartDatum = Formatieren(App.StartTime, "EEEE, dd.MM.yy")
            sEndDatum = Formatieren(App.EndTime, "EEEE, dd.MM.yy")

            LBi = New ListBoxItem()

            ' Any error while adding separators or headers is swallowed, so the appointment's own
            ' row is still added.
            Try
                Dim lbiLine As ListBoxItem
                Dim lbiDate As ListBoxItem
                lbiLine = New ListBoxItem()
                lbiDate = New ListBoxItem()
                ' Only these three lists, matched by name, get day separators and headers. A
                ' header is written only when the start date moves past test, so an appointment
                ' dated earlier than the one before it gets no header of its own.
                If lb.Name = "ListeHeute" Or lb.Name = "ListeMorgen" Or lb.Name = "ListeWoche" Then
                    If App.StartTime.Date > test Then
                        test = App.StartTime.Date
                        ' An empty list gets only the header and no separator line above it.
                        If lb.Items.Count > 0 Then
                            Dim boxline As Rectangle = New Rectangle
                            boxline.Height = 1
                            boxline.Width = 650
                            boxline.Margin = New Thickness(0, 2, 0, 0)
                            boxline.Fill = Application.Current.Resources("PhoneSubtleBrush")
                            lbiLine.Content = boxline
                            lb.Items.Add(lbiLine)
                        End If
                        ' Day and month names follow the current culture.
                        lbiDate.Content = test.ToString("dddd  d. MMMM ", CultureInfo.CurrentCulture)
                        lbiDate.Opacity = 0.7
                        lbiDate.Foreground = colorWeekFortsetzung
                        lb.Items.Add(lbiDate)
                    End If
                End If
            Catch

            End Try

            ' Here sStartDate serves only to pick one of three layouts. Each layout is a grid with
            ' a narrow marker column and a text column, and three rows for label, start date and
            ' end date. This first layout uses an outlined bar and a smaller label in the subtle
            ' brush.
            If sStartDate.Contains("_") Then
                Dim elip As Rectangle = New Rectangle
                Dim tblStart As TextBlock = New TextBlock()
                Dim tblEnd As TextBlock = New TextBlock()
                Dim tblText As TextBlock = New TextBlock()
                Dim dG As Grid = New Grid()
                Dim rdt1, rdt2, rdt3 As RowDefinition
                Dim coldf1, coldf2 As ColumnDefinition
                rdt1 = New RowDefinition()
                rdt2 = New RowDefinition()
                rdt3 = New RowDefinition()
                coldf1 = New ColumnDefinition()
                coldf2 = New ColumnDefinition()
                ' Only the marker column gets a fixed width; the text column takes the remaining
                ' width.
                coldf1.Width = New GridLength(ColumnWidth)
                dG.RowDefinitions.Add(rdt1)
                dG.RowDefinitions.Add(rdt2)
                dG.RowDefinitions.Add(rdt3)
                dG.ColumnDefinitions.Add(coldf1)
                dG.ColumnDefinitions.Add(coldf2)
                elip.Height = 24
                elip.Width = 12
                elip.Margin = New Thickness(0, 12, 0, 0)
                elip.VerticalAlignment = Windows.VerticalAlignment.Top
                elip.HorizontalAlignment = Windows.HorizontalAlignment.Center
                ' Only Stroke is set here, so the bar is drawn as an outline, unlike the filled
                ' markers of the other two layouts.
                If AccountsFarbe Then
                    elip.Stroke = SiCo
                Else
                    elip.Stroke = colorWeekStandard
                End If

                tblText.Text = etikett
                tblText.TextWrapping = TextWrapping.Wrap
                tblText.Foreground = Application.Current.Resources("PhoneSubtleBrush")
                tblText.FontSize = Application.Current.Resources("PhoneFontSizeNormal")
                tblText.FontFamily = Application.Current.Resources("PhoneFontFamilySemiLight")
                tblText.LineHeight = 30
                tblText.SetValue(Grid.RowProperty, 0)
                tblText.SetValue(Grid.ColumnProperty, 1)
                tblStart.Text = sStartDatum
                tblStart.TextWrapping = TextWrapping.Wrap

                tblStart.SetValue(Grid.RowProperty, 1)
                tblStart.SetValue(Grid.ColumnProperty, 1)
                tblStart.Style = Application.Current.Resources("PhoneTextAccentStyle")
                tblEnd.Text = sEndDatum
                tblEnd.TextWrapping = TextWrapping.Wrap

                tblEnd.SetValue(Grid.RowProperty, 2)
                tblEnd.SetValue(Grid.ColumnProperty, 1)
                tblEnd.Style = Application.Current.Resources("PhoneTextSubtleStyle")

                dG.Children.Add(elip)
                dG.Children.Add(tblText)
                dG.Children.Add(tblStart)
                dG.Children.Add(tblEnd)
                LBi.Content = dG
            Else
                ' Compares the first character of sStartDate with sBis, which the multi-day
                ' branches put at the front. A match gets a filled circle marker instead of a bar.
                If sStartDate.Substring(0, 1) = AppResources.sBis Then


                    Dim tblStart As TextBlock = New TextBlock()
                    Dim tblEnd As TextBlock = New TextBlock()
                    Dim tblText As TextBlock = New TextBlock()
                    Dim tblDauerStart As TextBlock = New TextBlock()
                    Dim tblDauerEnd As TextBlock = New TextBlock()
                    Dim dG As Grid = New Grid()
                    Dim rdt1, rdt2, rdt3 As RowDefinition
                    Dim coldf1, coldf2 As ColumnDefinition
                    rdt1 = New RowDefinition()
                    rdt2 = New RowDefinition()
                    rdt3 = New RowDefinition()
                    coldf1 = New ColumnDefinition()
                    coldf2 = New ColumnDefinition()
                    coldf1.Width = New GridLength(ColumnWidth)
                    dG.RowDefinitions.Add(rdt1)
                    dG.RowDefinitions.Add(rdt2)
                    dG.RowDefinitions.Add(rdt3)
                    dG.ColumnDefinitions.Add(coldf1)
                    dG.ColumnDefinitions.Add(coldf2)


                    ' A 14 by 14 circle, offset 15 from the top of its cell and centred in the
                    ' marker column.
                    Dim ell As Ellipse = New Ellipse()
                    ell.Height = 14
                    ell.Width = 14
                    ell.Margin = New Thickness(0, 15, 0, 0)
                    ell.VerticalAlignment = Windows.VerticalAlignment.Top
                    ell.HorizontalAlignment = Windows.HorizontalAlignment.Center


                    ' Without account colours, the circle uses colorWeekFortsetzung, the same
                    ' brush as the day headers, not colorWeekStandard.
                    If AccountsFarbe Then
                        ell.Stroke = SiCo
                        ell.Fill = SiCo
                    Else
                        ell.Stroke = colorWeekFortsetzung
                        ell.Fill = colorWeekFortsetzung
                    End If


                    tblText.Text = etikett
                    tblText.TextWrapping = TextWrapping.Wrap
                    tblText.Foreground = Application.Current.Resources("PhoneAccentBrush")
                    tblText.FontSize = Application.Current.Resources("PhoneFontSizeLarge")
                    tblText.FontFamily = Application.Current.Resources("PhoneFontFamilySemiLight")
                    tblText.LineHeight = 30
                    tblText.SetValue(Grid.RowProperty, 0)
                    tblText.SetValue(Grid.ColumnProperty, 1)

                    ' Start date in the normal style, end date in the subtle style below it.
                    tblDauerStart.Text = sStartDatum
                    tblDauerStart.TextWrapping = TextWrapping.Wrap

                    tblDauerStart.SetValue(Grid.RowProperty, 1)
                    tblDauerStart.SetValue(Grid.ColumnProperty, 1)
                    tblDauerStart.Style = Application.Current.Resources("PhoneTextNormalStyle")
                    tblDauerEnd.Text = sEndDatum
                    tblDauerEnd.TextWrapping = TextWrapping.Wrap

                    tblDauerEnd.SetValue(Grid.RowProperty, 2)
                    tblDauerEnd.SetValue(Grid.ColumnProperty, 1)
                    tblDauerEnd.Style = Application.Current.Resources("PhoneTextSubtleStyle")

                    dG.Children.Add(ell)
                    dG.Children.Add(tblText)
                    dG.Children.Add(tblDauerStart)
                    dG.Children.Add(tblDauerEnd)
                    LBi.Content = dG
                Else

                    ' Every other case, including under-a-day and all-day entries, gets a filled
                    ' 12 by 24 bar and a large label in the accent brush.
                    Dim elip As Rectangle = New Rectangle
                    Dim tblStart As TextBlock = New TextBlock()
                    Dim tblEnd As TextBlock = New TextBlock()
                    Dim tblText As TextBlock = New TextBlock()
                    Dim dG As Grid = New Grid()
                    Dim rdt1, rdt2, rdt3 As RowDefinition
                    Dim coldf1, coldf2 As ColumnDefinition
                    rdt1 = New RowDefinition()
                    rdt2 = New RowDefinition()
                    rdt3 = New RowDefinition()
                    coldf1 = New ColumnDefinition()
                    coldf2 = New ColumnDefinition()
                    coldf1.Width = New GridLength(ColumnWidth)
                    dG.RowDefinitions.Add(rdt1)
                    dG.RowDefinitions.Add(rdt2)
                    dG.RowDefinitions.Add(rdt3)
                    dG.ColumnDefinitions.Add(coldf1)
                    dG.ColumnDefinitions.Add(coldf2)

                    elip.Height = 24
                    elip.Width = 12
                    elip.Margin = New Thickness(0, 12, 0, 0)
                    elip.VerticalAlignment = Windows.VerticalAlignment.Top
                    elip.HorizontalAlignment = Windows.HorizontalAlignment.Center


                    ' The bar is filled with the account colour, or colorWeekStandard when account
                    ' colours are off.
                    If AccountsFarbe Then
                        elip.Stroke = SiCo
                        elip.Fill = SiCo
                    Else
                        elip.Stroke = colorWeekStandard
                        elip.Fill = colorWeekStandard
                    End If


                    tblText.Text = etikett
                    tblText.TextWrapping = TextWrapping.Wrap
                    tblText.Foreground = Application.Current.Resources("PhoneAccentBrush")
                    tblText.FontSize = Application.Current.Resources("PhoneFontSizeLarge")
                    tblText.FontFamily = Application.Current.Resources("PhoneFontFamilySemiLight")
                    tblText.LineHeight = 30
                    tblText.SetValue(Grid.RowProperty, 0)
                    tblText.SetValue(Grid.ColumnProperty, 1)

                    tblStart.Text = sStartDatum
                    tblStart.TextWrapping = TextWrapping.Wrap

                    tblStart.SetValue(Grid.RowProperty, 1)
                    tblStart.SetValue(Grid.ColumnProperty, 1)
                    tblStart.Style = Application.Current.Resources("PhoneTextAccentStyle")
                    tblEnd.Text = sEndDatum
                    tblEnd.TextWrapping = TextWrapping.Wrap

                    tblEnd.SetValue(Grid.RowProperty, 2)
                    tblEnd.SetValue(Grid.ColumnProperty, 1)
                    tblEnd.Style = Application.Current.Resources("PhoneTextSubtleStyle")

                    dG.Children.Add(elip)
                    dG.Children.Add(tblText)
                    dG.Children.Add(tblStart)
                    dG.Children.Add(tblEnd)
                    LBi.Content = dG
                End If
            End If

            LBi.VerticalContentAlignment = VerticalAlignment.Top
            ' The Tag carries the Appointment so ListSelectionChanged can read it back. Separator
            ' and header items carry no Tag.
            LBi.Tag = App
            If vergangen Then
                ' Rows for appointments that have already ended are dimmed to 60 percent opacity.
                LBi.Opacity = 0.6
            End If

            lb.Items.Add(LBi)
        Next


    End Sub
    ''' <summary>
    ''' Has the Comparison(Of Appointment) shape, so it can be passed to List.Sort: ascending by
    ''' StartTime, and 0 for equal starts.
    ''' </summary>
    Private Shared Function CompareByStart(ByVal e As Appointment, ByVal o As Appointment) As Integer
        Return e.StartTime.CompareTo(o.StartTime)
    End Function
    Public Sub OnTimerTickRead()

    End Sub
    Public Sub OnTimerTick()
        Dim test As String
        ' The minute is converted to a string, so its last character is the ones digit. Minute 30
        ' gives "30", ending in "0", which allows a refresh; minute 5 gives "5", which does not.
        test = DateTime.Now.Minute
        If CDbl(test.Substring(test.Length - 1, 1)) = 0 Then
            ' A refresh needs a tick that lands on second 0 of such a minute. If no tick does, the
            ' refresh waits for the next matching minute.
            If DateTime.Now.Second = 0 Then
                ' The lists are cleared first, because ReadAppointmentsFromCalendar appends to them.
                ListenLoeschen()
                ReadAppointmentsFromCalendar(Nothing, Nothing)
            End If
        End If

        ' The captions are rewritten on every tick, whether or not a refresh happened. Today's
        ' caption shows the current time, and the other three show today's date.
        EndDateToday.Text = DateTime.Now.ToString("HH:mm", CultureInfo.CurrentCulture)
        EndDateTomorrow.Text = DateTime.Now.ToString("dd.MM.yy", CultureInfo.CurrentCulture)
        EndDateWeek.Text = DateTime.Now.ToString("dd.MM.yy", CultureInfo.CurrentCulture)
        EndDateNextWeek.Text = DateTime.Now.ToString("dd.MM.yy", CultureInfo.CurrentCulture)

    End Sub
    Private Sub ListSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try

            ' Reads ListBox1 whatever the sender is.
            If ListBox1.SelectedIndex > -1 Then

                Dim selectedItem As ListBoxItem = TryCast(ListBox1.SelectedItem, ListBoxItem)


                ' Only rows whose Tag is an Appointment navigate. Selecting a separator or header
                ' item does nothing, because its Tag is Nothing.
                If TypeOf selectedItem.Tag Is Appointment Then
                    ' ListApp is set before navigating, so it is already in place when
                    ' AppointmentDetails loads.
                    ListApp = selectedItem.Tag
                    NavigationService.Navigate(New System.Uri("/AppointmentDetails.xaml", UriKind.Relative))
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
