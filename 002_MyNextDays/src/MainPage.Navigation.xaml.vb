' Navigation and list-tap handlers for the main page, sharing the partial class's state:
' appointment lists, week counters, account index and flags. Menu and button handlers reset that
' state and call ReadAppointmentsFromCalendar. Each then navigates to the week, day, search or
' details page with an "op" query value. OnNavigatedTo sets localized labels and orientation
' sizes, and clears and reloads the lists on the first call or on return from settings.
' ApplyStartView can redirect to a configured start view once. The selection handlers put the
' tapped appointment in ListApp before opening AppointmentDetails.
Imports System.Windows.Navigation
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Info
Imports System.IO.IsolatedStorage
Imports System.Threading.Thread
Imports System.Windows.Threading
Imports Microsoft.Phone.UserData
Imports Microsoft.Phone.Shell
Imports System.Windows.Resources
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic


Partial Public Class MainPage
    Inherits PhoneApplicationPage

#Region "Kultur"

#End Region

#Region "ContextMenu"



    ''' <summary>
    ''' The previous DirektWeek becomes curWeek when positive, otherwise curWeek is 0. DirektWeek is
    ''' then recomputed from Heute relative to the week start that PivotWeek.FirstDayOfWeek returns
    ''' for UserDataStart.
    ''' </summary>
    Private Sub OpenWeekView(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DirektWeek > 0 Then
            curWeek = DirektWeek

        Else
            curWeek = 0
        End If

        Dim erstesDatum As Date = PivotWeek.FirstDayOfWeek(UserDataStart)


        ' Formatting to a date-only string and converting back drops the time of day, so the span
        ' below counts from midnight of that start day.
        Dim curMonday As Date = CDate(erstesDatum.ToString("yyyy.MM.dd"))


        Dim span = Heute - curMonday
        ' The division is floating-point before Math.Floor, giving a 1-based week index. For
        ' example, 15 days gives Floor(2.14)+1 = 3. 3 days before the start gives Floor(-0.43)+1 =
        ' 0.
        DirektWeek = Math.Floor(span.Days / 7) + 1
        lastItem = 0


        ' Navigates to the week pivot with op=goweek, after DirektWeek and curWeek are set.
        Me.NavigationService.Navigate(New Uri("/PivotWeek.xaml?op=goweek", UriKind.RelativeOrAbsolute))

    End Sub
#End Region


    ''' <summary>
    ''' Runs each time the menu opens, so the first two headers always show the current
    ''' DirektWeekString and DetailsString. The menu must have at least two items, or the index
    ''' access throws.
    ''' </summary>
    Private Sub OnContextMenuOpened(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim mnu As ContextMenu = sender
        Dim itm As MenuItem = (mnu.Items(0))
        itm.Header = DirektWeekString

        itm = mnu.Items(1)
        itm.Header = DetailsString


    End Sub


    Private Sub NoOpRoutedHandler(ByVal sender As Object, ByVal e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' When a live tile exists, ApplyStartView runs first and may already navigate to a start view
    ''' before Page4 is requested.
    ''' </summary>
    Private Sub Time_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        If LiveTileGenerated = True Then
            ApplyStartView(Nothing, Nothing)
        End If

        Me.NavigationService.Navigate(New Uri("/Page4.xaml?op=none", UriKind.RelativeOrAbsolute))
    End Sub

    Private Sub menuTagesAnsicht(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The day view is loaded for today, whatever date was shown before.
        curDate = Date.Today

        ' Reading starts again from the first account. Every reload in this file resets this index
        ' to 0 first.
        _currentAccountIndex = 0

        ReadAppointmentsFromCalendar(Nothing, Nothing)

        Me.NavigationService.Navigate(New Uri("/Page1.xaml?op=none", UriKind.RelativeOrAbsolute))


    End Sub

    Private Sub menuWochenAnsicht(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Unlike the day view, curDate is left unchanged here; only the account index is reset
        ' before reloading.
        _currentAccountIndex = 0
        ReadAppointmentsFromCalendar(Nothing, Nothing)

        Me.NavigationService.Navigate(New Uri("/PivotWeek.xaml?op=none", UriKind.RelativeOrAbsolute))

    End Sub

    'Auslösen, wenn auf Suche geklickt wird
    Private Sub BuildAppointmentList(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If LiveTileGenerated = True Then
            ApplyStartView(Nothing, Nothing)
        End If

        'ich sammle hier die Kalendereinträge und ihre Datumsangaben ins Doppellistfeld
        '...und dann zeige ich die gefundenen Daten im neuen Searchcontrol an.

        Dim i As Integer = 0

        ' Termine is rebuilt from myList in list order. Each entry is "Subject, short date ( n)",
        ' where n is the 1-based position, so the second appointment ends with "( 2)".
        Termine.Clear()
        If myList.Count > 0 Then
            For Each app As Appointment In myList
                i += 1
                Termine.Add(app.Subject + ", " + app.StartTime.ToShortDateString + " ( " + i.ToString + ")")

            Next
        End If

        ' The search term is cleared before SearchAll opens with op=new.
        Suchterm = Nothing


        Suchen(Nothing, Nothing)

    End Sub



    Private Sub Suchen(ByVal sender As Object, ByVal e As EventArgs)
        Me.NavigationService.Navigate(New Uri("/SearchAll.xaml?op=new", UriKind.RelativeOrAbsolute))
    End Sub

    Protected Overrides Sub OnNavigatedTo(ByVal e As System.Windows.Navigation.NavigationEventArgs)
        MyBase.OnNavigatedTo(e)

        Dim leer As New Date()
        ' Resetting DirektWeek on every arrival means the next OpenWeekView starts with curWeek =
        ' 0.
        DirektWeek = 0

        ' Unknown cultures fall to Case Else, which uses English with slightly different end-label
        ' wording than en-US.
        Select Case Kultur
            Case "de-DE"
                Me.StartLabel.Text = "Passende Termine: "
                Me.EndLabel.Text = "(findet keine passenden Vorschläge?" + Environment.NewLine + "Ja, aber machen Sie sich nichts daraus)"
            Case "en-US"
                Me.StartLabel.Text = "Matching dates: "
                Me.EndLabel.Text = "(doesn't find matching dates?" + Environment.NewLine + "Yes, but don't worry about it)"
            Case "fr-FR"
                Me.StartLabel.Text = "Dates correspondantes: "
                Me.EndLabel.Text = "(vous ne trouvez pas rendez-vous correspondants?" + Environment.NewLine + "Oui, mais ne vous inquiétez pas)"
            Case "it-IT"
                Me.StartLabel.Text = "appuntamenti corrispondenti: "
                Me.EndLabel.Text = "(non trovare gli appuntamenti corrispondenti?" + Environment.NewLine + "Sì, ma non ci si preoccupa)"
            Case Else
                Me.StartLabel.Text = "Matching dates: "
                Me.EndLabel.Text = "(don't find a single entry?" + Environment.NewLine + "Yes, but don't worry about it)"

        End Select

        ' "ddd" gives the abbreviated weekday name of the current culture.
        Me.StartDate.Text = UserDataStart.ToString("ddd. dd.MM.yyyy")
        Me.EndDate.Text = EndeDatum.ToString("ddd. dd.MM.yyyy")


        ' These sizes duplicate OnOrientationChanged; change both together. ListBox1Tomorrow is
        ' not resized in either place.
        Select Case Orientation

            Case PageOrientation.Landscape, PageOrientation.LandscapeLeft, PageOrientation.LandscapeRight
                MainGrid.Height = 320
                MainGrid.Width = 641
                ListBox1.MinWidth = 630
                ListBox1.Width = 630
                ListBox1Today.MinWidth = 630
                ListBox1Today.Width = 630
                ListBox1Week.MinWidth = 630
                ListBox1Week.Width = 630
                ListBox1NextWeek.MinWidth = 630
                ListBox1NextWeek.Width = 630

            Case Else

                MainGrid.Height = 550
                MainGrid.Width = 464
                ListBox1.MinWidth = 455
                ListBox1.Width = 455
                ListBox1Today.MinWidth = 455
                ListBox1Today.Width = 455
                ListBox1Week.MinWidth = 455
                ListBox1Week.Width = 455
                ListBox1NextWeek.MinWidth = 455
                ListBox1NextWeek.Width = 455
        End Select


        ' Reloading only on the first call or on return from settings keeps ordinary
        ' back-navigation from reading the calendar again.
        If ErsterAufruf = True Or BackFromSettings = True Then
            'Write relevant entries from UserData into the Global Entries List
            _currentAccountIndex = 0
            ' Clears everything first so nothing from the previous load is left when
            ' ReadAppointmentsFromCalendar runs.
            ListenLoeschen()
            ' ListenLoeschen must run before the read, so the list boxes and their backing lists
            ' start empty and stay index-aligned.
            ReadAppointmentsFromCalendar(Nothing, Nothing)
            ' The flag is cleared so the next return to this page does not reload again.
            BackFromSettings = False


            'Delete existing tiles: ' new in 1.4
            If LiveTileGenerated = True Then
                'Delete every tile
                ApplyStartView(Nothing, Nothing)
            End If
        End If

        ' On the first call this block is skipped, so the pivot, title, init message and
        ' application bar keep the state they had.
        If ErsterAufruf = False Then
            'Enable screen elements
            PivotMain.Opacity = 1
            ApplicationTitle.Opacity = 1

            InitMessage.Visibility = Visibility.Collapsed
            ApplicationBar.IsVisible = True
        End If


    End Sub


    ''' <summary>
    ''' Clears the four list boxes and the four backing collections together. The selection handlers
    ''' for today and tomorrow index the backing lists by list-box position, so the two must be
    ''' emptied and refilled in step.
    ''' </summary>
    Public Sub ListenLoeschen()
        ListBox1.Items.Clear()
        ListBox1Today.Items.Clear()
        ListBox1Tomorrow.Items.Clear()
        ListBox1Week.Items.Clear()
        ListBox1NextWeek.Items.Clear()

        _todayAppointments.Clear()
        _tomorrowAppointments.Clear()
        _weekAppointments.Clear()
        _laterAppointments.Clear()

    End Sub


    Public Sub refresh_click(ByVal sender As System.Object, ByVal e As EventArgs)
        ' In trial mode a navigation to AppointmentDetails is requested, but the method goes on
        ' and still reloads the lists.
        If App.IsTrial Then
            Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml?op=new", UriKind.RelativeOrAbsolute))
        End If
        _currentAccountIndex = 0

        ListenLoeschen()

        ReadAppointmentsFromCalendar(Nothing, Nothing)

    End Sub

    Public Function weekNumber(ByVal dt As Date) As Integer

        ' DayOfYear / 7 is floating-point division, rounded when stored in the Integer. Day 10
        ' gives 1.43, so 1; day 11 gives 1.57, so 2; days 1 to 3 give 0. No day falls exactly on
        ' .5.
        Dim wn As Integer = dt.DayOfYear() / 7
        Return (wn)

    End Function

    Private Sub ApplyStartView(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' For values 1 to 4 of StartWithWeekView, the matching view opens and MainpageLoaded is
        ' set, so the redirect happens only once. For 0 or any other value nothing opens and the
        ' flag stays False, so later calls check again.
        If MainpageLoaded = False Then
            Select Case StartWithWeekView

                Case 0

                Case 1 ' WeekView
                    OpenWeekView(Nothing, Nothing)
                    MainpageLoaded = True

                Case 2
                    OpenDetailsPage(Nothing, Nothing)
                    MainpageLoaded = True

                Case 3 'Weekview
                    menuWochenAnsicht(Nothing, Nothing)
                    MainpageLoaded = True

                Case 4
                    menuTagesAnsicht(Nothing, Nothing)
                    MainpageLoaded = True
            End Select
        End If
    End Sub

    Private Sub OnOrientationChanged(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.OrientationChangedEventArgs)

        ' The rectangles take the page's ActualWidth at the moment the event fires.
        Rectangle1.Width = Me.ActualWidth
        Rectangle1Today.Width = Me.ActualWidth
        Rectangle1Tomorrow.Width = Me.ActualWidth
        Rectangle1Week.Width = Me.ActualWidth

        Select Case Orientation

            Case PageOrientation.Landscape, PageOrientation.LandscapeLeft, PageOrientation.LandscapeRight
                MainGrid.Height = 320
                MainGrid.Width = 641
                ListBox1.MinWidth = 630
                ListBox1.Width = 630
                ListBox1Today.MinWidth = 630
                ListBox1Today.Width = 630
                ListBox1Week.MinWidth = 630
                ListBox1Week.Width = 630
                ListBox1NextWeek.MinWidth = 630
                ListBox1NextWeek.Width = 630

            Case Else
                MainGrid.Height = 550
                MainGrid.Width = 464
                ListBox1.MinWidth = 455
                ListBox1.Width = 455
                ListBox1Today.MinWidth = 455
                ListBox1Today.Width = 455
                ListBox1Week.MinWidth = 455
                ListBox1Week.Width = 455
                ListBox1NextWeek.MinWidth = 455
                ListBox1NextWeek.Width = 455
        End Select

    End Sub

    Private Sub ScrollListToTop(ByVal sender As System.Object, ByVal e As System.Windows.Input.GestureEventArgs)
        Try

            ' Both scroll handlers guard against an empty list and ignore any exception.
            If ListBox1.Items.Count > 0 Then
                Dim listElement As Object = ListBox1.Items(0)

                ListBox1.ScrollIntoView(listElement)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ScrollListToBottom(ByVal sender As System.Object, ByVal e As System.Windows.Input.GestureEventArgs)
        Try
            If ListBox1.Items.Count > 0 Then
                ' Count - 1 is the last item; the Count > 0 check keeps this from being -1.
                Dim listElement As Object = ListBox1.Items(ListBox1.Items.Count - 1)

                ListBox1.ScrollIntoView(listElement)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnUpcomingSelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try

            If ListBox1Today.SelectedIndex > -1 Then

                ' The selected position is used directly as an index into _todayAppointments.
                Dim SelectedIndex As Integer = ListBox1Today.SelectedIndex
                ' _todayAppointments must hold the same appointments in the same order as the
                ' list box, because the selected index is used directly.
                Dim selectedapp As Appointment = _todayAppointments(SelectedIndex)

                Dim MyItem As Appointment
                For Each MyItem In myList
                    ' Matches on subject and start time. If several items match, the last one
                    ' found sets the index.
                    If MyItem.Subject = selectedapp.Subject And MyItem.StartTime = selectedapp.StartTime Then
                        mySelectedItemIndex = myList.IndexOf(MyItem)
                    End If
                Next

                ' If nothing matched, mySelectedItemIndex keeps its earlier value (-1 after a
                ' previous selection), so this access throws and the Catch shows the message.
                ListApp = myList(mySelectedItemIndex)
                ' Reset so the next lookup cannot reuse this index.
                mySelectedItemIndex = -1
                Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml?op=jump", UriKind.RelativeOrAbsolute))
            End If

        Catch ex As Exception

            MessageBox.Show("An error has occurred while I was trying to find the selected appointment...")



        End Try


    End Sub

#Region "Pivot3_SelectionChanged"
    Private Sub OnWeekSelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try

            ' Works like the handler above but reads ListBox1Tomorrow and _tomorrowAppointments.
            ' Any exception is ignored without a message.
            If ListBox1Tomorrow.SelectedIndex > -1 Then

                Dim SelectedIndex As Integer = ListBox1Tomorrow.SelectedIndex


                ' Same order rule as for the upcoming list: _tomorrowAppointments must line up with the
                ' primary list box.
                Dim selectedapp As Appointment = _tomorrowAppointments(SelectedIndex)


                Dim MyItem As Appointment
                For Each MyItem In myList
                    If MyItem.Subject = selectedapp.Subject And MyItem.StartTime = selectedapp.StartTime Then
                        mySelectedItemIndex = myList.IndexOf(MyItem)
                    End If
                Next


                ListApp = myList(mySelectedItemIndex)
                mySelectedItemIndex = -1
                Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml?op=jump", UriKind.RelativeOrAbsolute))
            End If

        Catch ex As Exception


        End Try


    End Sub

#End Region
#Region "Wanderveranstaltungen"

    Private Sub OnOverviewSelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        Try
            If ListBox1Week.SelectedIndex > -1 Then

                ' The week list holds ListBoxItem objects with the appointment in Tag, so no
                ' lookup in myList is needed. Any other item type makes the assignment throw into
                ' the silent Catch.
                Dim NewApp As ListBoxItem
                NewApp = ListBox1Week.SelectedItem

                ' Items whose Tag is not an Appointment are selected without any navigation.
                If TypeOf NewApp.Tag Is Appointment Then
                    ListApp = NewApp.Tag

                    Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml?op=jump", UriKind.RelativeOrAbsolute))
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region


    Private Sub OnReminderSelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        Try
            ' Same Tag-based lookup as the week list, but reading ListBox1NextWeek.
            If ListBox1NextWeek.SelectedIndex > -1 Then

                Dim newapp As ListBoxItem
                newapp = ListBox1NextWeek.SelectedItem

                If TypeOf newapp.Tag Is Appointment Then
                    ListApp = newapp.Tag

                    Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml?op=jump", UriKind.RelativeOrAbsolute))
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
