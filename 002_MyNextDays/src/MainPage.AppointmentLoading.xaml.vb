' Fetches appointments from every calendar account on the phone for a window around today and
' merges the asynchronous per-account answers into one list. Once every account has answered, it
' rebuilds the pivot views: the full list, today, tomorrow, this week and next week.
' ReadAppointmentsFromCalendar must run first, because it resets _accountSearchCounts and
' mytmpList before starting the searches. OnAppointmentsSearchCompleted then counts answers per
' account and hands the merged myList to RefreshAppointmentViews. The file also holds helpers for
' the about prompt, reading a stored text file, parsing colour strings and opening the details
' page.
Imports System.Windows
Imports System.IO.IsolatedStorage
Imports System.Resources
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports Microsoft.Phone.Tasks
Imports System.IO
Imports Microsoft.Phone.UserData
Imports Microsoft.Phone.Info
Imports Coding4Fun.Phone.Controls
Imports System.Windows.Marketplace
Imports System.Windows.Media.Animation
Imports Localization

Partial Public Class MainPage
    Inherits PhoneApplicationPage

    Private Sub OpenDetailsPage(ByVal sender As Object, ByVal e As EventArgs)

        StartTag = DateTime.Now
        StartTag = UserDataStart

        ' The relative page address comes from the embedded string table, so the navigation target
        ' changes only there.
        NavigationService.Navigate(New Uri(ResourceVault.ReadEmbeddedString(12120), UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Expects "#AARRGGBB". The first character is skipped and the pairs map to alpha, red, green
    ''' and blue in that order. For example, "#FF336699" gives A=255, R=51, G=102, B=153. A shorter
    ''' string throws from Substring, and non-hex digits throw from Convert.ToByte.
    ''' </summary>
    Public Shared Function GetColorFromHexa(ByVal hexacolor As String) As SolidColorBrush
        Return New SolidColorBrush(Color.FromArgb(Convert.ToByte(hexacolor.Substring(1, 2), 16), Convert.ToByte(hexacolor.Substring(3, 2), 16), Convert.ToByte(hexacolor.Substring(5, 2), 16), Convert.ToByte(hexacolor.Substring(7, 2), 16)))
    End Function

    Private Sub About_click(sender As Object, e As EventArgs)
        ' When a live tile has been generated, the start view is reapplied before the prompt
        ' opens.
        If LiveTileGenerated = True Then
            ApplyStartView(Nothing, Nothing)
        End If

        Dim prompt As AboutPrompt = New AboutPrompt()

        ' Set "about" prompt values
        prompt.Title = ResourceVault.ReadEmbeddedString(12146)
        Dim AboutStringShort As String

        AboutStringShort = ResourceVault.ReadEmbeddedString(12170)
        AboutStringShort = ResourceVault.ReadEmbeddedString(12182)
        AboutStringShort = AboutStringShort + ResourceVault.ReadEmbeddedString(12312)

        prompt.Body = AboutText
        prompt.Footer = ResourceVault.ReadEmbeddedString(12324)
        prompt.VersionNumber = ResourceVault.ReadEmbeddedString(12472)

        ' Show "about" prompt
        Try
            ' Any exception from showing the prompt is swallowed, so the click never crashes the
            ' page.
            prompt.Show()
        Catch
        End Try
    End Sub

    Private Sub LoadStoredText(ByRef tmpString As String)

        Dim isoStore = IsolatedStorageFile.GetUserStoreForApplication()
        Dim reader As StreamReader = Nothing
        Try
            ' OpenOrCreate means a missing file is created empty. That path yields an empty
            ' string, not the fallback text.
            reader = New StreamReader(New IsolatedStorageFileStream(ResourceVault.ReadEmbeddedString(12500), FileMode.OpenOrCreate, isoStore))


            Dim line = reader.ReadToEnd()
            tmpString = line


            reader.Close()
        Catch
            ' The fallback text is used only when opening or reading the file throws.
            tmpString = ResourceVault.ReadEmbeddedString(12528)
        End Try
    End Sub

    ' Termine von allen Kalendern lesen
    Private Sub ReadAppointmentsFromCalendar(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ' Clearing the binding drops the old list contents before the new searches run.
        Me.ListBox1.DataContext = Nothing

        Dim userData As Appointments = New Appointments()
        AddHandler userData.SearchCompleted, AddressOf OnAppointmentsSearchCompleted

        Dim startData As Date = New Date()
        UserDataStart = DateTime.Now

        ' The window is now minus HorizonBack days up to now plus HorizonForward days, keeping the
        ' current time of day. At noon, HorizonBack=2 starts the search two days earlier at noon.
        UserDataStart = UserDataStart.AddDays(-HorizonBack)
        StartDatum = UserDataStart


        Dim endData As Date
        EndeDatum = DateTime.Now.AddDays(HorizonForward)
        UserDataEnd = EndeDatum

        ' Each account's search returns at most this many appointments.
        Dim maxAppointments As Integer = 500
        Dim acct As Account

        ' Resetting the per-account answer counts and the temporary list makes the completion
        ' handler treat the next answers as a fresh run.
        Array.Clear(_accountSearchCounts, 0, _accountSearchCounts.Length)
        mytmpList.Clear()

        Dim summierer As Integer = 0
        ' Accounts are listed from a separate Appointments instance, but every search runs on
        ' userData, so all results arrive at the one handler.
        For Each acct In New Appointments() _
            .Accounts
            summierer = summierer + 1
            ' The state passed back is the account name plus its 1-based position, for example
            ' name + "1" for the first account. The completion handler matches this string against
            ' Kalendername.
            userData.SearchAsync(UserDataStart, UserDataEnd, maxAppointments, acct, acct.Name.ToString + summierer.ToString)
        Next

    End Sub

    ''' <summary>
    ''' Runs once per account search. It adds each enabled account's first result set to mytmpList
    ''' and publishes the merged list only after all numAccounts accounts have answered.
    ''' </summary>
    Private Sub OnAppointmentsSearchCompleted(ByVal sender As Object,
                                           ByVal e As AppointmentsSearchEventArgs)

        Dim appt As Appointment
        Dim acc As String

        acc = e.State

        ' The match succeeds only if Kalendername(k) holds the same name-plus-position string sent
        ' as state. Without a match, _currentAccountIndex keeps its value from the previous
        ' answer.
        For k As Integer = 1 To numAccounts
            If String.Equals(acc, MainPage.Kalendername(k)) Then
                _currentAccountIndex = k
            End If
        Next

        ' An empty result adds nothing but still counts as this account's answer for the merge
        ' check further down.
        If (e.Results.Count() = 0) Then
            Me.StartDate.Text = e.StartTimeInclusive.ToString(ResourceVault.ReadEmbeddedString(12620))
            Me.EndDate.Text = e.EndTimeInclusive.ToString(ResourceVault.ReadEmbeddedString(12626))
            Me.StartDateToday.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12632))
            Me.EndDateToday.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12638))
            Me.StartDateTomorrow.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12644))
            Me.EndDateTomorrow.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12650))
            Me.StartDateWeek.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12656))
            Me.EndDateWeek.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12662))
            Me.StartDateNextWeek.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12668))
            Me.EndDateNextWeek.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12674))

            ' An empty answer still raises this account's count, so it takes part in the
            ' completion check below.
            _accountSearchCounts(_currentAccountIndex) = _accountSearchCounts(_currentAccountIndex) + 1

            _answeredAccounts = 0
            For k As Integer = 1 To numAccounts
                If _accountSearchCounts(k) > 0 Then
                    _answeredAccounts = _answeredAccounts + 1
                End If
            Next
        Else
            ' Prüfung: ist der Kalender überhaupt anzeigen?
            Dim j1 As Integer = 0
            For k As Integer = 1 To numAccounts
                If Kalender(k) = True Then
                    j1 = j1 + 1
                End If
            Next

            ' If no calendar is enabled, the first one is enabled so that at least one account's
            ' results can be shown.
            If j1 = 0 Then
                Kalender(1) = True
                j1 = 1
            End If

            ' Results are taken only from an enabled account answering for the first time. Repeat
            ' answers or disabled accounts are only counted.
            If (Kalender(_currentAccountIndex) = True) And (_accountSearchCounts(_currentAccountIndex) = 0) Then

                _accountSearchCounts(_currentAccountIndex) = _accountSearchCounts(_currentAccountIndex) + 1
                Me.StartDate.Text = e.StartTimeInclusive.ToString(ResourceVault.ReadEmbeddedString(12680))
                Me.EndDate.Text = e.EndTimeInclusive.ToString(ResourceVault.ReadEmbeddedString(12686))
                Me.StartDateToday.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12692))
                Me.EndDateToday.Text = System.DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12698))

                ' Prüfung: ist bereits ein Kalender gelesen worden?
                _answeredAccounts = 0
                ' _answeredAccounts counts the accounts that have answered so far. A value of 1 means
                ' this is the first answer of the run.
                For k As Integer = 1 To numAccounts
                    If _accountSearchCounts(k) > 0 Then
                        _answeredAccounts = _answeredAccounts + 1
                    End If
                Next

                ' The count already includes this account, so 1 means it is the first to deliver
                ' results. Any leftovers in mytmpList are dropped before adding.
                If _answeredAccounts = 1 Then
                    mytmpList.Clear()
                End If


                Try
                    For Each appt In e.Results
                        mytmpList.Add(appt)
                    Next
                Catch ex As Exception
                    ' An error while copying results shows a message. The appointments added
                    ' before the error stay in the list.
                    MessageBox.Show(ResourceVault.ReadEmbeddedString(12704))
                End Try

            Else
                ' Results are discarded here, but the answer still counts toward completion.
                _accountSearchCounts(_currentAccountIndex) = _accountSearchCounts(_currentAccountIndex) + 1

                _answeredAccounts = 0
                For k As Integer = 1 To numAccounts
                    If _accountSearchCounts(k) > 0 Then
                        _answeredAccounts = _answeredAccounts + 1
                    End If
                Next
            End If
        End If

        ' With three accounts, counts of 1, 0 and 1 give two answers and nothing happens. The
        ' third answer makes three, which reaches numAccounts and publishes the list.
        If _answeredAccounts >= numAccounts Then

            ' Frühere Listen löschen
            myList.Clear()

            ' TmpList nach List umkopieren
            For Each listedAppt As Appointment In mytmpList
                myList.Add(listedAppt)
            Next

            ' The old view lists are cleared before the rebuild fills them again.
            ListenLoeschen()
            mytmpList.Clear()

            RefreshAppointmentViews()

            ' The start view is reapplied after the refresh so it reflects the new data.
            If LiveTileGenerated = True Then
                ApplyStartView(Nothing, Nothing)
            End If
        End If

    End Sub

    ' Termine Update
    Private Sub RefreshAppointmentViews()
        LokaleStringsSetzen()

        Me.ListBox1.Items.Clear()

        Dim tmpDatumsTyp As String

        tmpDatumsTyp = ResourceVault.ReadEmbeddedString(12752)

        ' Sorting myList once by CompareByStart keeps every filtered list below in start order
        ' too.
        myList.Sort(AddressOf CompareByStart)

        Heute = Date.Today
        Listefüllen(Me.ListBox1, myList)

        ' Only the first refresh picks the pivot page from StartWithWeekView: 0 selects page 1, 5
        ' selects page 0 and 6 selects page 3. Other values keep the current page.
        If ErsterAufruf = True Then

            Select Case StartWithWeekView
                Case 0
                    Me.PivotMain.SelectedIndex = 1
                Case 5
                    Me.PivotMain.SelectedIndex = 0
                Case 6
                    Me.PivotMain.SelectedIndex = 3
            End Select
            ErsterAufruf = False
        End If

        mytmpList.Clear()

        Me.ListBox1.SelectedIndex = -1

        Me.ListBox1Today.DataContext = Nothing

        Dim DayStart As Date
        Dim DayEnd As Date

        ' Today runs from 00:00:00 to 23:59:59.
        DayStart = New Date(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 0, 0, 0)
        DayEnd = New Date(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 23, 59, 59)


        For Each app In myList
            Try
                ' Keeps appointments that overlap today: those inside the day, running past its
                ' end, starting before it and ending after midnight, or covering it whole. An
                ' appointment from 22:00 today to 01:00 tomorrow matches the second test here and
                ' the third test in the tomorrow filter, so it appears in both lists.
                If (((app.StartTime >= DayStart) And (app.EndTime <= DayEnd)) Or ((app.StartTime <= DayEnd) And (app.EndTime >= DayEnd)) Or ((app.StartTime <= DayStart) And (app.EndTime > DayStart)) Or ((app.StartTime <= DayStart) And (app.EndTime >= DayEnd))) Then      ' = Tag
                    _todayAppointments.Add(app)
                End If
            Catch ex As Exception
            End Try
        Next

        Me.ListBox1Today.Items.Clear()

        Listefüllen(Me.ListBox1Today, _todayAppointments)

        Me.ListBox1Today.SelectedIndex = -1

        Me.StartDateTomorrow.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12780))
        Me.EndDateTomorrow.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12786))


        _tomorrowAppointments.Clear()
        Me.ListBox1Tomorrow.DataContext = Nothing

        Dim TomorrowStart As Date
        Dim TomorrowEnd As Date

        ' Tomorrow uses the same bounds as today, shifted one day, and the same overlap tests.
        TomorrowStart = DayStart.AddDays(1)
        TomorrowEnd = DayEnd.AddDays(1)

        For Each app In myList
            Try
                If (((app.StartTime >= TomorrowStart) And (app.EndTime <= TomorrowEnd)) Or ((app.StartTime <= TomorrowEnd) And (app.EndTime >= TomorrowEnd)) Or ((app.StartTime <= TomorrowStart) And (app.EndTime > TomorrowStart)) Or ((app.StartTime <= TomorrowStart) And (app.EndTime >= TomorrowEnd))) Then
                    _tomorrowAppointments.Add(app)
                End If
            Catch ex As Exception
            End Try
        Next

        Me.ListBox1Tomorrow.Items.Clear()

        Listefüllen(Me.ListBox1Tomorrow, _tomorrowAppointments)

        Me.ListBox1Tomorrow.SelectedIndex = -1

        Heute = Date.Today
        Me.StartDateWeek.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12792))
        Me.EndDateWeek.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12798))


        Me.ListBox1Week.DataContext = Nothing

        Dim WeekStart As Date
        Dim WeekEnd As Date

        ' The week runs from the first day of the current week for seven days, ending 1 ms before
        ' the next week starts, so its end is inclusive.
        WeekStart = PivotWeek.FirstDayOfWeek(Date.Today)
        WeekEnd = WeekStart.AddDays(7)
        WeekEnd = WeekEnd.AddMilliseconds(-1)

        For Each app In myList
            Try
                ' Same overlap tests as the day filters, except that an appointment ending exactly
                ' at WeekStart also counts.
                If (((app.StartTime >= WeekStart) And (app.EndTime <= WeekEnd)) Or ((app.StartTime <= WeekEnd) And (app.EndTime >= WeekEnd)) Or ((app.StartTime <= WeekStart) And (app.EndTime >= WeekStart)) Or ((app.StartTime <= WeekStart) And (app.EndTime >= WeekEnd))) Then
                    _weekAppointments.Add(app)
                End If
            Catch ex As Exception
            End Try
        Next

        Me.ListBox1Week.Items.Clear()

        Listefüllen(Me.ListBox1Week, _weekAppointments)

        Me.ListBox1Week.SelectedIndex = -1

        Me.StartDateNextWeek.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12804))
        Me.EndDateNextWeek.Text = DateTime.Now.ToString(ResourceVault.ReadEmbeddedString(12810))

        _laterAppointments.Clear()
        Me.ListBox1NextWeek.DataContext = Nothing

        Dim NextWeekEnd As Date

        ' _nextWeekStart is derived from WeekEnd, and NextWeekEnd is WeekEnd plus seven days,
        ' which is the last millisecond of the following week.
        _nextWeekStart = WeekEnd.AddMilliseconds(1)
        NextWeekEnd = WeekEnd.AddDays(7)
        _nextWeekStart = _nextWeekStart.AddMilliseconds(1)


        For Each app In myList
            Try
                If (((app.StartTime >= _nextWeekStart) And (app.EndTime <= NextWeekEnd)) Or ((app.StartTime <= NextWeekEnd) And (app.EndTime >= NextWeekEnd)) Or ((app.StartTime <= _nextWeekStart) And (app.EndTime >= _nextWeekStart)) Or ((app.StartTime <= NextWeekEnd) And (app.EndTime >= NextWeekEnd))) Then
                    _laterAppointments.Add(app)
                End If
            Catch ex As Exception
            End Try

        Next

        Me.ListBox1NextWeek.Items.Clear()

        Listefüllen(Me.ListBox1NextWeek, _laterAppointments)

        Me.ListBox1NextWeek.SelectedIndex = -1


    End Sub

End Class
