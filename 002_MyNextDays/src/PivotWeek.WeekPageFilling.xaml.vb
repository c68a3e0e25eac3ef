Imports Microsoft.Phone.Controls
Imports System.Windows
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.Shell
Imports System.Net.NetworkInformation
Imports System.Windows.Media
Imports System.Globalization
Imports System.ComponentModel
Imports Microsoft.Phone.UserData
Imports System.Linq
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Localization

Partial Public Class PivotWeek
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Runs when the week pivot changes page. It works out whether the user swiped forward or
    ''' back and moves curWeek to match. It then empties only the page now shown and refills it
    ''' with that week's dates, today's highlight and the week's appointments.
    ''' </summary>
    Private Sub OnWeekSelectionChanged(ByVal e As Object, ByVal o As SelectionChangedEventArgs)

        ' This is the width in pixels of the marker column in every item layout below.
        Dim imageheightweek3 As Integer = 16

        'Farb-Dummy
        Dim NewColor As SolidColorBrush

        ' dateFormat is read once per call and shared by all four pages, for the seven day titles
        ' and for the end dates of multi-day entries. A change to the string behind its key
        ' therefore shows on every page at once. The heading dates use keys of their own.
        Dim dateFormat As String

        ' Both direction flags are set before curWeek changes, and nothing after the week update
        ' reads them. farberaus selects the backward path and farbreinaus the forward one.
        Dim farberaus, farbreinaus As Boolean

        ' jj walks the account tables and jjj walks the day numbers an appointment covers. i0 is
        ' scratch space, reused as a day offset, a last-day offset and a list box column. Each use
        ' below sets i0 just before reading it.
        Dim jj, i0, jjj As Integer
        ' i, i1, i2 and i3 are the counters for pages 0 to 3. As locals they start at 0 on every
        ' call, so the text block count restarts each time a page is refilled. Each one is later
        ' reused, first for the week's first-day offset and then for column numbers.
        Dim i, i1, i2, i3 As Integer

        ' The text form of the index drives the direction test and every Select Case below. Each
        ' comparison with 0 to 3 converts the text back to a number, so the page filled is always
        ' the one the pivot now shows.
        Dim current As String = CStr(WeekPivot.SelectedIndex)
        ' The pivot's four pages form a ring, and the new index is compared with
        ' MainPage.lastItem to find the direction. This is True only when the new page sits
        ' just before the old one: 3 after 0, 0 after 1, 1 after 2, 2 after 3. Every other
        ' pair counts as a forward move, including a jump of two pages or the same index.
        ' current holds the index as text, so these comparisons rely on it converting back to
        ' a number. MainPage.lastItem must still hold the previous index when this runs,
        ' because this handler only reads it.
        farberaus = (current = 3 And MainPage.lastItem = 0) Or (current = 0 And MainPage.lastItem = 1) Or (current = 1 And MainPage.lastItem = 2) Or (current = 2 And MainPage.lastItem = 3)
        ' Exactly one of the two branches below runs.
        farbreinaus = Not farberaus

        ' This format is used for the day titles and for the end dates of multi-day entries.
        dateFormat = ResourceVault.ReadEmbeddedString(34654)

        ' Week n of the view covers StartDatum + (n - 1) * 7 to StartDatum + n * 7 - 1;
        ' curWeek counts from 1.
        Dim StartDatum As DateTime = FirstDayOfWeek(MainPage.StartDatum)

        ' curDatum is used only by pages 1 to 3. They store each formatted day title in it just
        ' before giving the title to its text block.
        Dim curDatum As String

        ' This branch also runs when the index is unchanged or jumps by two pages, because
        ' farbreinaus is simply the negation of the backward test.
        If farbreinaus Then
            ' A nonzero DirektWeek is a jump target. Going forward, it becomes the week shown
            ' and is set back to 0, so the next swipe steps by one again.
            If MainPage.DirektWeek = 0 Then
                ' Nothing here caps the forward step, so repeated forward swipes keep raising
                ' curWeek, and maxWeek follows it further down.
                MainPage.curWeek += 1
            Else
                ' The jump target replaces the current week outright. A jump to week 6 made while
                ' week 2 is shown puts week 6 on the page the user has just swiped to.
                MainPage.curWeek = MainPage.DirektWeek

                MainPage.DirektWeek = 0
            End If
            ' Only the list boxes on the page now shown are emptied. The other three pages
            ' keep their items until they become current and are refilled. Each selected
            ' element is cast to ListBox, so the filter must yield list boxes only.
            Select Case current
                ' Page 0 uses ContentPanel1, while pages 1 to 3 use the _week…Content panels. A
                ' container renamed for one page must be changed in each of the three clearing
                ' blocks and in that page's filling block further down.
                Case 0
                    ' Items.Clear removes the entries built the last time this page was shown.
                    ' Without it, appointments would be listed twice after the refill.
                    For Each component In ContentPanel1.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                        ' The cast cannot fail, because IsListBox lets only ListBox elements
                        ' through and AsUIElement returns each element unchanged.
                        Dim lb As ListBox = CType(component, ListBox)
                        lb.Items.Clear()
                    Next
                Case 1
                    ' Page 1 clears the list boxes in _weekTwoContent; their items belong to
                    ' whatever week that page showed before.
                    For Each component In _weekTwoContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                        Dim lb As ListBox = CType(component, ListBox)
                        lb.Items.Clear()
                    Next
                Case 2
                    ' Page 2 clears its list boxes in _weekThreeContent in the same way.
                    For Each component In _weekThreeContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                        Dim lb As ListBox = CType(component, ListBox)
                        lb.Items.Clear()
                    Next
                Case 3
                    ' Page 3 clears its list boxes in _weekFourContent; the other three pages keep
                    ' their items.
                    For Each component In _weekFourContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                        Dim lb As ListBox = CType(component, ListBox)
                        lb.Items.Clear()
                    Next
            End Select
        ElseIf farberaus Then
            ' The week never goes below 1. Swiping back from week 1 wraps to maxWeek, the
            ' highest week reached so far; with maxWeek = 5, week 1 is followed by week 5.
            If MainPage.curWeek > 1 Then
                ' A pending jump is used on a backward swipe only when curWeek is above 1; from
                ' week 1 the wrap branch runs instead.
                If MainPage.DirektWeek = 0 Then
                    ' A backward swipe from week 4 shows week 3 on the page the user has just
                    ' swiped to.
                    MainPage.curWeek = MainPage.curWeek - 1
                Else
                    ' Going back with a pending jump lands on the week before it; DirektWeek =
                    ' 4, for example, shows week 3.
                    MainPage.curWeek = MainPage.DirektWeek - 1

                    ' This reset matches the forward branch, so a jump target is used once.
                    MainPage.DirektWeek = 0
                End If
                ' This clearing block is the same as the one in the forward branch. The refill
                ' further down does not depend on which direction was taken.
                Select Case current
                    Case 0
                        For Each component In ContentPanel1.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 1
                        For Each component In _weekTwoContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 2
                        For Each component In _weekThreeContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 3
                        For Each component In _weekFourContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                End Select
            Else
                ' In the wrap, DirektWeek is neither read nor reset, so a pending jump
                ' survives until a later swipe.
                MainPage.curWeek = MainPage.maxWeek

                ' The same clearing runs for the wrap to maxWeek, so the page shows only that
                ' week's entries.
                Select Case current
                    Case 0
                        For Each component In ContentPanel1.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 1
                        For Each component In _weekTwoContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 2
                        For Each component In _weekThreeContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                    Case 3
                        For Each component In _weekFourContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                            Dim lb As ListBox = CType(component, ListBox)
                            lb.Items.Clear()
                        Next
                End Select
            End If
        End If


        ' maxWeek only ever grows, and it sets the week that a backward swipe from week 1
        ' wraps to.
        If MainPage.curWeek > MainPage.maxWeek Then
            ' Forward swipes from week 1 to week 3 leave maxWeek at 3, and a backward swipe from
            ' week 1 then shows week 3. A direct jump to a higher week raises maxWeek in the same
            ' way.
            MainPage.maxWeek = MainPage.curWeek
        End If

        ' curDatum starts each call as Nothing and is filled again only if page 1, 2 or 3 is the
        ' one refilled.
        curDatum = Nothing
        ' Only the page now shown is filled, and the other three pages are left untouched. This
        ' matches the clearing above, which also touched only this page.
        Select Case current
            Case 0
                ' days, day, myStart and istHeute are declared inside this Case, so each page has
                ' its own copies, and none of them keeps a value between calls.
                Dim days() As Boolean
                Dim day As DayOfWeek
                Dim myStart As Double
                Dim istHeute As Boolean

                ' The first seven text blocks get the week's dates, and a block after them
                ' gets the heading that spans the week. i counts the blocks and is then
                ' reused: the heading branch sets it to the week's first-day offset, which the
                ' today check below reads.
                For Each component In ContentPanel1.Children.Where(AddressOf IsTextBlock).Select(AddressOf AsUIElement)
                    ' The counter is raised before use, so the first text block gets i = 1 and the
                    ' offset (curWeek - 1) * 7, the week's first day.
                    i = i + 1
                    ' The cast is sound because IsTextBlock lets only TextBlock elements into this
                    ' loop.
                    Dim lblTag As TextBlock = CType(component, TextBlock)
                    ' Text blocks come in the order of ContentPanel1.Children, so the seven day
                    ' titles must come first, left to right, with the heading after them. The
                    ' heading branch resets i, and any block after it is judged by that new value.
                    ' With curWeek = 1, i becomes 0, and a ninth block would get day 1's date.
                    If i <= 7 Then
                        ' This is the offset from StartDatum of this block's day; for week 3,
                        ' the fourth block is (3 - 1) * 7 + 4 - 1 = 17.
                        i0 = (MainPage.curWeek - 1) * 7 + i - 1
                        ' AddDays moves StartDatum forward by whole days. If StartDatum is a
                        ' Monday and i0 = 17, this title shows the Thursday of the third week.
                        lblTag.Text = StartDatum.AddDays(i0).ToString(dateFormat)
                    Else
                        'Kopfdatum für Tag nach Woche erzeugen
                        i = (MainPage.curWeek - 1) * 7
                        ' These are the offsets of the week's first and last day; week 3 gives
                        ' 14 and 20.
                        i0 = MainPage.curWeek * 7 - 1
                        ' The heading's first and last dates use their own format keys and the
                        ' current culture, independent of dateFormat.
                        Dim datstart As String = StartDatum.AddDays(i).ToString(ResourceVault.ReadEmbeddedString(34678), CultureInfo.CurrentCulture)
                        Dim datend As String = StartDatum.AddDays(i0).ToString(ResourceVault.ReadEmbeddedString(34684), CultureInfo.CurrentCulture)
                        ' Each heading joins _cultureTitle, a separator, the start date, a second
                        ' separator and the end date. The portrait and landscape texts differ only
                        ' in the separator keys. They are kept in fields, so they still hold these
                        ' values after the handler returns.
                        _weekOnePortraitHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(34690) & datstart & ResourceVault.ReadEmbeddedString(34698) & datend
                        _weekOneLandscapeHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(34708) & datstart & ResourceVault.ReadEmbeddedString(34716) & datend
                        ' The week number is taken from the week's last day, minus one.
                        ' Substring(4, 2) keeps the fifth and sixth characters of its text, so
                        ' the number must print with at least six characters or Substring
                        ' throws.
                        Dim week As Integer = GetIsoWeek(StartDatum.AddDays(i0)) - 1
                        ' Each of the two headings then gets the week number, after a separator
                        ' read with its own key.
                        _weekOnePortraitHeaderText = _weekOnePortraitHeaderText & ResourceVault.ReadEmbeddedString(34736) & week.ToString.Substring(4, 2)
                        _weekOneLandscapeHeaderText = _weekOneLandscapeHeaderText & ResourceVault.ReadEmbeddedString(34748) & week.ToString.Substring(4, 2)
                        ' Both headings are built every time, and _layoutPhase only picks
                        ' which one is shown.
                        If _layoutPhase = 0 Then
                            lblTag.Text = _weekOnePortraitHeaderText
                        Else
                            lblTag.Text = _weekOneLandscapeHeaderText
                        End If
                    End If
                Next

                'Farben der Tage einstellen
                TagesTitel01.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34760)), Brush) '1
                ' As for the first title, each brush is looked up in Application.Current.Resources
                ' by a key and cast to Brush. Every key must therefore name a Brush resource, or
                ' the cast throws.
                TagesTitel02.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34796)), Brush) '2
                TagesTitel03.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34832)), Brush) '3
                TagesTitel04.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34868)), Brush) '4
                TagesTitel05.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34904)), Brush) '5
                TagesTitel06.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34940)), Brush) '6
                TagesTitel07.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(34976)), Brush) '7

                ' All seven titles were just reset to their theme brushes, which clears any
                ' highlight left from an earlier week before today is marked again. The lower
                ' bound uses i, which the heading branch of the loop above left at this week's
                ' first-day offset. i0 is seven days later, and both ends are inclusive; week
                ' 2, for example, checks offsets 7 to 14.
                i0 = MainPage.curWeek * 7
                ' And evaluates both comparisons. If the container had no heading text block, i
                ' would still hold the count 7 here, and for week 1 the check would start one week
                ' late.
                If DateTime.Now >= StartDatum.AddDays(i) And DateTime.Now <= StartDatum.AddDays(i0) Then
                    ' istHeute only gates the highlight below. When it is False, all seven titles
                    ' keep the theme brushes just set.
                    istHeute = True
                Else
                    istHeute = False
                End If

                ' The titles map to weekdays in a fixed order starting with Monday, so the
                ' highlighted title is right only if the shown week starts on Monday.
                day = DateTime.Now.DayOfWeek
                ' The magenta brush goes on exactly one title, chosen by today's weekday alone;
                ' istHeute decides only whether any title is marked.
                If istHeute Then
                    Select Case day
                        Case DayOfWeek.Monday
                            TagesTitel01.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Tuesday
                            TagesTitel02.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Wednesday
                            TagesTitel03.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Thursday
                            TagesTitel04.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Friday
                            TagesTitel05.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Saturday
                            TagesTitel06.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Sunday
                            TagesTitel07.Foreground = MainPage.colormagenta
                    End Select
                End If

                ' days is indexed by column, from 1 for the week's first day to 7 for its
                ' last; index 0 is never set. Its length is HorizonForward + 2, so
                ' HorizonForward must be at least 7. A same-day appointment on the day right
                ' after the week passes the checks below and writes index 8 (FromDate =
                ' myStart + 7 gives 7 + 1). That flag is never read by a list box tagged 1 to
                ' 7.
                ReDim days(MainPage.HorizonForward + 1)
                ' This recomputes the first-day offset that the heading branch left in i. From
                ' here on i0 carries that offset, and i is free to serve as a column number.
                i0 = (MainPage.curWeek - 1) * 7
                ' myStart is the day number of the first day shown; with curWeek = 3 it is
                ' Math.Floor(StartDatum.ToOADate) + 14.
                myStart = Math.Floor(StartDatum.ToOADate) + i0

                ' On this page dum_varItem and endtxt are declared outside the appointment loop,
                ' so they carry the previous appointment's text into the next one. A full-day
                ' entry does not set endtxt, but the full-day layout never reads endtxt, so the
                ' old value is not shown.
                Dim dum_varItem As String = Nothing
                Dim endtxt As String = Nothing
                ' MainPage.myList must be sorted by ascending start. The loop stops at the
                ' first appointment that starts after the day following this week. Anything
                ' listed after that appointment is never drawn, even if it starts earlier.
                For Each ersterTermin As Appointment In MainPage.myList
                    ' ToOADate counts days since 30 December 1899, with the time of day as a
                    ' fraction. Flooring keeps only the day, so all the day arithmetic below
                    ' compares midnights.
                    Dim FromDate As Double = Math.Floor(ersterTermin.StartTime.ToOADate)
                    ' An appointment ending exactly at midnight has that new day as its ToDate. An
                    ' all-day Monday event ending Tuesday 00:00 therefore has a ToDate one above
                    ' its FromDate.
                    Dim ToDate As Double = Math.Floor(ersterTermin.EndTime.ToOADate)

                    ' Account colours are matched by exact name over entries 1 to numAccounts,
                    ' and the first match wins. NewColor is declared once for the whole
                    ' method, so it is reset for each appointment: if no name matches, it
                    ' takes the standard week colour, as unused account slots do.
                    If MainPage.AccountsFarbe = True Then
                        ' When account colouring is off, NewColor is not reset here. Every layout
                        ' then takes the fixed week brushes, so the old value is never read.
                        NewColor = MainPage.colorWeekStandard
                        ' AccountName and AccountColor are read from index 1 up to numAccounts.
                        ' With numAccounts = 0 the body never runs, and NewColor stays at the
                        ' standard week colour.
                        For jj = 1 To MainPage.numAccounts
                            If ersterTermin.Account.Name = MainPage.AccountName(jj) Then
                                NewColor = MainPage.AccountColor(jj)
                                Exit For
                            End If
                        Next
                    End If
                    ' A private appointment never shows its subject; _privateSubjectText is shown in
                    ' its place. _subjectText carries this text into every layout below.
                    If ersterTermin.IsPrivate Then
                        ' _subjectText is set before the range test below. After the handler it
                        ' therefore holds the label of the last appointment the loop looked at,
                        ' including one that ended the loop.
                        _subjectText = _privateSubjectText
                    Else
                        _subjectText = ersterTermin.Subject
                    End If

                    ' An appointment is kept if it starts no later than the day after the week
                    ' and ends no earlier than the week's first day. An appointment starting
                    ' later ends the loop at the Exit For below.
                    If FromDate <= myStart + 7 Then
                        ' Say myStart is day N. An appointment ending on day N - 1 is skipped,
                        ' while one ending on day N at 00:30 is kept. A timed entry from N - 1 at
                        ' 20:00 to N at 00:30 flags columns 0 and 1, and only column 1 is used.
                        If ToDate < myStart Then
                            'Ignore this Termin
                        Else
                            ' deltaFrom is negative for appointments that began before this
                            ' week. They still go on and mark the days they reach.
                            Dim deltaFrom = CInt(FromDate - myStart)
                            ' deltaFrom is 0 for an appointment starting on the week's first day
                            ' and 6 for one starting on its last day.
                            If deltaFrom <= 7 Then
                                ' deltaTo counts the midnights crossed, so it is 0 when an
                                ' appointment starts and ends on the same day.
                                Dim deltaTo = CInt(ToDate - FromDate)

                                ' The flags are cleared for every appointment, so each one
                                ' lands only in the columns it covers.
                                Array.Clear(days, 0, days.Length)
                                ' TerminNächstenTag is True when the end date falls on a later
                                ' calendar date than the start date. The branches below go by
                                ' deltaTo and _lastsExactlyOneDay.
                                Dim TerminNächstenTag As Boolean = False
                                If (ersterTermin.EndTime.Date - ersterTermin.StartTime.Date).Days > 0 Then TerminNächstenTag = True
                                ' duration is the full TimeSpan from start to end, while deltaTo
                                ' counts calendar days. For example, 09:00 to 09:00 the next day
                                ' gives Days = 1, Hours = 0 and Minutes = 0, which sets
                                ' _lastsExactlyOneDay. A run of 09:00 to 09:30 the next day has
                                ' Minutes = 30 and leaves it False.
                                Dim duration = ersterTermin.EndTime - ersterTermin.StartTime
                                ' _lastsExactlyOneDay is a per-appointment
                                ' flag. It is reset before every test so no earlier
                                ' appointment's value carries over.
                                _lastsExactlyOneDay = False
                                ' True only for a duration of exactly one day with zero hours
                                ' and minutes, such as Monday 10:00 to Tuesday 10:00. Seconds
                                ' are not checked.
                                If duration.Days > 0 AndAlso duration.Days = 1 And duration.Hours = 0 And duration.Minutes = 0 Then _lastsExactlyOneDay = True
                                ' A timed appointment crossing midnight counts as multi-day
                                ' here; 22:00 to 01:00 the next day fills two columns.
                                If deltaTo > 0 Then
                                    ' And binds tighter than Or, so this reads (deltaTo = 1
                                    ' And IsAllDayEvent) Or _lastsExactlyOneDay. A one-day all-day
                                    ' event runs from midnight to midnight, so its deltaTo is
                                    ' 1. The loop then stops at ToDate - 1 and flags only that
                                    ' event's own day. Example: with FromDate = myStart + 2
                                    ' and ToDate = myStart + 3, only days(3) is set. A timed
                                    ' appointment lasting exactly one day also comes here and
                                    ' shows only in its start column.
                                    If deltaTo = 1 And ersterTermin.IsAllDayEvent Or _lastsExactlyOneDay Then
                                        ' Only this branch builds the label from a prefix and
                                        ' _subjectText. endtxt is left as it was, which the
                                        ' full-day layout allows because it shows only the
                                        ' subject.
                                        dum_varItem = ResourceVault.ReadEmbeddedString(35012) & _subjectText
                                        ' FromDate and ToDate are whole numbers, so converting
                                        ' them to the Integer loop variable loses nothing.
                                        For jjj = FromDate To ToDate - 1
                                            ' i is reused here as the column number; the today
                                            ' check above has already read its earlier value.
                                            ' myStart maps to column 1, so jjj = myStart + 4
                                            ' gives column 5. Days outside the week fall outside
                                            ' 1..7 and are skipped. An appointment that began
                                            ' last week therefore marks only the columns it
                                            ' reaches in this one.
                                            i = CInt(jjj - myStart + 1)
                                            ' And evaluates both sides. With i = 0 or 8, nothing
                                            ' is flagged and the loop moves on to the next day.
                                            If i > 0 And i <= 7 Then
                                                days(i) = True
                                            End If
                                        Next
                                    Else
                                        ' Multi-day entries land here: all-day events of two or
                                        ' more days, and timed entries that cross midnight but do
                                        ' not last exactly one day.
                                        If ersterTermin.IsAllDayEvent Then
                                            ' The end date shown is the day before EndTime,
                                            ' which matches the ToDate - 1 bound used for
                                            ' all-day events below.
                                            endtxt = ersterTermin.EndTime.AddDays(-1).ToString(dateFormat)
                                            ' For an all-day event the label holds a prefix and
                                            ' the end date, but no subject. The subject reaches
                                            ' the item separately through _subjectText.
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35022) & endtxt
                                        Else
                                            ' For a timed event the date shown is EndTime's own
                                            ' date, formatted with dateFormat.
                                            endtxt = ersterTermin.EndTime.ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35034) & endtxt
                                            ' The end time is added only when it is not exactly
                                            ' midnight, so an appointment ending at 00:00 shows
                                            ' the date alone.
                                            If ersterTermin.EndTime.Hour > 0 Or ersterTermin.EndTime.Minute > 0 Then
                                                ' endtxt and dum_varItem get the end time through
                                                ' separate keys. The row shown on screen and the
                                                ' label used for the layout tests can therefore
                                                ' differ in separator and time format.
                                                endtxt = endtxt & ResourceVault.ReadEmbeddedString(35046) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35054))
                                                dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35060) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35068))
                                            End If
                                        End If
                                        ' An all-day event's EndTime is the midnight after its
                                        ' last day, so that day is left out. A timed event is
                                        ' also flagged on the day it ends. Example: all-day
                                        ' Monday to Wednesday ends Thursday 00:00 and flags
                                        ' Monday to Wednesday. A timed Monday 20:00 to
                                        ' Wednesday 10:00 also flags Monday to Wednesday.
                                        Dim daysEndToUse As Double
                                        If ersterTermin.IsAllDayEvent Then
                                            ' Take an all-day event whose EndTime is Thursday
                                            ' 00:00. Its ToDate is Thursday, so ToDate - 1 makes
                                            ' Wednesday the last day flagged.
                                            daysEndToUse = ToDate - 1
                                        Else
                                            daysEndToUse = ToDate
                                        End If
                                        ' Suppose the week's first column is a Monday. A timed
                                        ' entry from Friday 18:00 to the following Tuesday 08:00
                                        ' flags columns 5 to 7 here. Monday and Tuesday come out
                                        ' as 8 and 9, which fall past column 7, so they are left
                                        ' for the next week's page.
                                        For jjj = FromDate To daysEndToUse
                                            i = CInt(jjj - myStart + 1)
                                            If i > 0 And i <= 7 Then
                                                days(i) = True
                                            End If
                                        Next
                                    End If
                                ElseIf FromDate >= myStart Then
                                    ' ToDate >= myStart has already been checked, so any entry
                                    ' with a deltaTo of 0 or less starts on or after myStart and
                                    ' always takes this branch. An end earlier than the start
                                    ' gives a negative deltaTo and lands in the start column.
                                    days(CInt(FromDate - myStart + 1)) = True
                                    ' endtxt keeps the time range alone for the first row, and
                                    ' dum_varItem adds the label after it.
                                    dum_varItem = ersterTermin.StartTime.ToString(ResourceVault.ReadEmbeddedString(35074)) & ResourceVault.ReadEmbeddedString(35080) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35086))
                                    endtxt = dum_varItem
                                    ' In this label the time range comes before the subject, so
                                    ' its first character comes from the start time's format, not
                                    ' from a prefix key.
                                    dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35092) & _subjectText
                                End If

                                ' Each list box's Tag must be numeric text giving its column,
                                ' or Integer.Parse throws. On this page the tag indexes days
                                ' directly, so the tags must lie in 1..7.
                                For Each dayListBox As ListBox In ContentPanel1.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                                    ' The Tag's text is parsed as a number. A tag of "3" makes
                                    ' this list box column 3, and it receives every item whose
                                    ' days(3) flag is set.
                                    i0 = Integer.Parse(CStr(dayListBox.Tag))

                                    ' An appointment that spans several days gets its own
                                    ' ListBoxItem in each flagged column.
                                    If days(i0) = True Then
                                        ' A new ListBoxItem and grid are built for each flagged
                                        ' column, because one element can sit in only one list
                                        ' box. A three-day entry therefore produces three separate
                                        ' items.
                                        Dim lbItem As New ListBoxItem

                                        ' Only the first character of dum_varItem picks the
                                        ' layout, so the prefixes written above must start
                                        ' with a different character for each kind. The first
                                        ' branch draws one text line beside an outlined
                                        ' rectangle. The second draws a filled ellipse with
                                        ' two rows, and the last a filled rectangle with two
                                        ' rows. dum_varItem is always set when a day is
                                        ' flagged, because every branch that sets a flag also
                                        ' sets it.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35100) Then
                                            ' The full-day layout is one wrapping text block for
                                            ' the subject, beside a hollow bar in the narrow
                                            ' column.
                                            Dim txtBlockText As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef3 As New RowDefinition
                                            Dim rowDef4 As New RowDefinition
                                            Dim coldef3 As New ColumnDefinition
                                            Dim coldef4 As New ColumnDefinition
                                            ' Column 0 is fixed at imageheightweek3 (16) pixels
                                            ' for the marker shape, and column 1 takes the rest
                                            ' for the text.
                                            coldef3.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            ' Both rows are added, although this layout puts
                                            ' nothing in row 1.
                                            itemGrid.RowDefinitions.Add(rowDef3)
                                            itemGrid.RowDefinitions.Add(rowDef4)
                                            ' Column definitions are indexed in the order they are
                                            ' added. coldef3 becomes the 16-pixel column 0, and
                                            ' coldef4, left at its default width, becomes column
                                            ' 1.
                                            itemGrid.ColumnDefinitions.Add(coldef3)
                                            itemGrid.ColumnDefinitions.Add(coldef4)

                                            ' The bar is 14 pixels high and 6 wide. It is centred
                                            ' in the narrow column, aligned to the top and moved 6
                                            ' pixels down.
                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center
                                                If MainPage.AccountsFarbe Then
                                                    ' Only the outline is coloured here, so full-day
                                                    ' entries show a hollow bar while the other layouts
                                                    ' fill theirs.
                                                    .Stroke = NewColor
                                                Else
                                                    ' Without account colouring the hollow bar takes
                                                    ' colorWeekFullday, the same brush this item's
                                                    ' Foreground gets further down when the full-day key
                                                    ' matches.
                                                    .Stroke = MainPage.colorWeekFullday
                                                End If
                                            End With

                                            ' The subject wraps within column 1 and uses the
                                            ' shared week font size, so a long subject makes the
                                            ' item taller, not wider.
                                            With txtBlockText
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            ' String.Contains is case-sensitive, and every entry
                                            ' in WortListe is tested. When several words match,
                                            ' the last one in the list sets the colour. An
                                            ' exception, such as a Nothing Text in the list, is
                                            ' swallowed. The text then keeps the colour set by
                                            ' the entries tested before it.
                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            ' The rectangle keeps the default Grid.Column of 0, so
                                            ' only the text block needs its column set.
                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText)
                                            ' The text moves to column 1 while the shape stays
                                            ' in column 0. With no row set, both sit in row 0
                                            ' and the second row stays empty.
                                            txtBlockText.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        ElseIf dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35106) Then
                                            ' The continuation layout puts endtxt in row 0 and the
                                            ' subject in row 1 of column 1, with a small filled
                                            ' dot in column 0.
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The dot is 8 by 8 pixels with a 9-pixel top margin.
                                            ' Unlike the dots on pages 1 to 3, this one has no
                                            ' VerticalAlignment set.
                                            Dim txtImage As New Ellipse
                                            With txtImage  'Fortsetzung
                                                .Height = 8
                                                .Width = 8
                                                .Margin = New Thickness(0, 9, 0, 0)

                                                ' With account colouring, outline and fill both take
                                                ' the account colour, so the dot is solid. Without
                                                ' it, both take colorWeekFortsetzung.
                                                If MainPage.AccountsFarbe = True Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFortsetzung
                                                    .Fill = MainPage.colorWeekFortsetzung
                                                End If
                                            End With

                                            With txtBlockText2
                                                ' In the two-row layouts, endtxt goes in row 0 above
                                                ' the label in row 1. For a single-day timed entry
                                                ' this is the time range; for a multi-day entry it
                                                ' is the end date.
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            ' The children are added before txtBlockText1 gets its
                                            ' text. Placement comes from the attached Row and
                                            ' Column values, not from the order of Add.
                                            itemGrid.Children.Add(txtImage)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            ' Word colouring in the two-row layouts tests only
                                            ' txtBlockText1, the subject. The endtxt row keeps the
                                            ' item's colour.
                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            ' Row 1 puts the subject under the endtxt row, in the
                                            ' same wide column.
                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        Else
                                            ' This standard layout is used for any label whose
                                            ' first character matches neither layout key above.
                                            ' Its rows match the continuation layout, but it has a
                                            ' bar in place of the dot.
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The bar has the size and offset of the full-day bar,
                                            ' but both Stroke and Fill are set, so it is solid.
                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekStandard
                                                    .Fill = MainPage.colorWeekStandard
                                                End If
                                            End With

                                            With txtBlockText2
                                                ' For a single-day timed entry this row shows the
                                                ' time range built earlier. For a timed multi-day
                                                ' entry it shows the end date, with the time when
                                                ' the entry does not end at midnight.
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        End If
                                        ' Top alignment keeps the grid at the top of the item when
                                        ' the item is taller than its content.
                                        lbItem.VerticalContentAlignment = VerticalAlignment.Top
                                        ' The item carries its Appointment in Tag.
                                        lbItem.Tag = ersterTermin

                                        ' fulldayYesNo starts as False for each item, and only the
                                        ' first colour test below sets it.
                                        Dim fulldayYesNo As Boolean = False
                                        ' The same prefix test sets the item's colour. A
                                        ' Foreground set on a TextBlock from WortListe is a
                                        ' local value, so it wins over the colour inherited
                                        ' from the item.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35112) Then
                                            ' The test above this line compares a one-character
                                            ' substring with the whole string read for key 35112,
                                            ' so it can only pass if that string is a single
                                            ' character.
                                            lbItem.Foreground = MainPage.colorWeekFullday
                                            fulldayYesNo = True
                                        ElseIf dum_varItem.Contains(ResourceVault.ReadEmbeddedString(35118)) Then      'Fortsetzung
                                            ' The test above this line looks for key 35118
                                            ' anywhere in the label, not just at its start. A
                                            ' single-day timed label ends with the subject, so a
                                            ' subject containing that text also gets
                                            ' colorWeekFortsetzung.
                                            lbItem.Foreground = MainPage.colorWeekFortsetzung
                                        Else
                                            lbItem.Foreground = MainPage.colorWeekStandard
                                        End If
                                        ' Appointments that have already ended stay in the
                                        ' list at 60 percent opacity.
                                        If ersterTermin.EndTime < DateTime.Now Then
                                            ' Opacity dims the whole item, marker included. The
                                            ' full EndTime is compared with the current time, so
                                            ' an entry ending at 14:00 fades after 14:00 that day.
                                            lbItem.Opacity = 0.6
                                        End If

                                        ' Only all-day items that took the full-day prefix go
                                        ' to the top. Each one is inserted at index 0, so
                                        ' several of them end up in reverse list order ahead
                                        ' of the timed items.
                                        If ersterTermin.IsAllDayEvent And fulldayYesNo Then
                                            ' Inserting at 0 into an empty list gives the same
                                            ' result as Add: the item ends up first.
                                            If dayListBox.Items.Count > 0 Then
                                                dayListBox.Items.Insert(0, lbItem)
                                            Else
                                                dayListBox.Items.Add(lbItem)
                                            End If
                                        Else
                                            ' Timed and multi-day items keep the order in which
                                            ' myList yields them, which, given the sorting the
                                            ' loop depends on, is ascending start.
                                            dayListBox.Items.Add(lbItem)
                                        End If
                                    End If
                                Next
                            Else
                                Exit For
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
            ' Page 1 repeats the steps of page 0 against _weekTwoContent, with i1 as its counter
            ' and list box tags offset by 7. The rules noted on page 0 hold here too.
            Case 1
                ' As on page 0, these locals belong to this Case alone.
                Dim days() As Boolean
                Dim day As DayOfWeek
                Dim myStart As Double
                Dim istHeute As Boolean

                For Each component In _weekTwoContent.Children.Where(AddressOf IsTextBlock).Select(AddressOf AsUIElement)
                    ' i1 counts this page's text blocks; it is separate from i, so nothing done on
                    ' page 0 affects it.
                    i1 = i1 + 1
                    Dim lblTag As TextBlock = CType(component, TextBlock)
                    If i1 <= 7 Then
                        ' Page 1 shows the same week arithmetic as page 0. In week 2, the third
                        ' title gets offset 7 + 3 - 1 = 9.
                        i0 = (MainPage.curWeek - 1) * 7 + i1 - 1
                        curDatum = StartDatum.AddDays(i0).ToString(dateFormat)
                        lblTag.Text = curDatum
                    Else
                        'Kopfdatum für Tag nach Woche erzeugen
                        i1 = (MainPage.curWeek - 1) * 7
                        ' The heading range runs from offset (curWeek - 1) * 7 to curWeek * 7 - 1;
                        ' in week 2 that is 7 to 13.
                        i0 = MainPage.curWeek * 7 - 1
                        ' The heading formats and separators on this page come from their own
                        ' keys, 35128 onward, so each page's heading can differ from the others.
                        Dim datstart As String = StartDatum.AddDays(i1).ToString(ResourceVault.ReadEmbeddedString(35128), CultureInfo.CurrentCulture)
                        Dim datend As String = StartDatum.AddDays(i0).ToString(ResourceVault.ReadEmbeddedString(35134), CultureInfo.CurrentCulture)
                        _weekTwoPortraitHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(35140) & datstart & ResourceVault.ReadEmbeddedString(35148) & datend
                        _weekTwoLandscapeHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(35158) & datstart & ResourceVault.ReadEmbeddedString(35166) & datend
                        ' As on page 0, the number's text needs at least six characters for
                        ' Substring(4, 2) below.
                        Dim week As Integer = GetIsoWeek(StartDatum.AddDays(i0)) - 1
                        _weekTwoPortraitHeaderText = _weekTwoPortraitHeaderText & ResourceVault.ReadEmbeddedString(35186) & week.ToString.Substring(4, 2)
                        _weekTwoLandscapeHeaderText = _weekTwoLandscapeHeaderText & ResourceVault.ReadEmbeddedString(35198) & week.ToString.Substring(4, 2)
                        ' _layoutPhase picks the portrait text at 0 and the landscape text for any
                        ' other value.
                        If _layoutPhase = 0 Then
                            lblTag.Text = _weekTwoPortraitHeaderText
                        Else
                            lblTag.Text = _weekTwoLandscapeHeaderText
                        End If
                    End If
                Next
                'Farben der Tage einstellen
                _weekTwoDay1Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35210)), Brush) '1
                ' The day titles on this page are reset from their own resource keys before
                ' today's title is marked.
                _weekTwoDay2Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35246)), Brush) '2
                _weekTwoDay3Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35282)), Brush) '3
                _weekTwoDay4Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35318)), Brush) '4
                _weekTwoDay5Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35354)), Brush) '5
                _weekTwoDay6Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35390)), Brush) '6
                _weekTwoDay7Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35426)), Brush) '7

                ' i0 becomes the end of the today check; in week 2 the check runs from offset 7 to
                ' offset 14, both ends inclusive.
                i0 = MainPage.curWeek * 7
                ' As on page 0, i1 holds the week's first-day offset only because the heading
                ' branch above set it.
                If DateTime.Now >= StartDatum.AddDays(i1) And DateTime.Now <= StartDatum.AddDays(i0) Then
                    istHeute = True
                Else
                    istHeute = False
                End If

                day = DateTime.Now.DayOfWeek
                If istHeute Then
                    ' _weekTwoDay1Title takes Monday and _weekTwoDay7Title takes Sunday, the same
                    ' fixed order as on page 0.
                    Select Case day
                        Case DayOfWeek.Monday
                            _weekTwoDay1Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Tuesday
                            _weekTwoDay2Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Wednesday
                            _weekTwoDay3Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Thursday
                            _weekTwoDay4Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Friday
                            _weekTwoDay5Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Saturday
                            _weekTwoDay6Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Sunday
                            _weekTwoDay7Title.Foreground = MainPage.colormagenta
                    End Select
                End If

                ' As on page 0, HorizonForward must be at least 7, so that a same-day
                ' appointment on the day after the week can write index 8.
                ReDim days(MainPage.HorizonForward + 1)

                ' i0 is set again to the week's first-day offset, because the today check above
                ' left it one week later.
                i0 = (MainPage.curWeek - 1) * 7
                ' In week 2, myStart is Math.Floor(StartDatum.ToOADate) + 7.
                myStart = Math.Floor(StartDatum.ToOADate) + i0

                ' myList must be sorted by ascending start here too, since the first
                ' appointment starting after the week ends the loop.
                For Each ersterTermin As Appointment In MainPage.myList
                    ' FromDate and ToDate drop the time of day, so an entry from 23:00 to 01:00
                    ' gives a FromDate one below its ToDate.
                    Dim FromDate As Double = Math.Floor(ersterTermin.StartTime.ToOADate)
                    Dim ToDate As Double = Math.Floor(ersterTermin.EndTime.ToOADate)

                    ' The account colour is chosen again for each appointment, with the standard
                    ' week colour as the fallback.
                    If MainPage.AccountsFarbe = True Then
                        NewColor = MainPage.colorWeekStandard
                        For jj = 1 To MainPage.numAccounts
                            If ersterTermin.Account.Name = MainPage.AccountName(jj) Then
                                NewColor = MainPage.AccountColor(jj)
                                Exit For
                            End If
                        Next
                    End If
                    ' A private appointment shows _privateSubjectText on this page too.
                    If ersterTermin.IsPrivate Then
                        _subjectText = _privateSubjectText
                    Else
                        _subjectText = ersterTermin.Subject
                    End If

                    ' An appointment starting on the day after this week still passes this test. A
                    ' same-day one then flags index 8, which no list box on this page reads.
                    If FromDate <= myStart + 7 Then
                        ' An appointment ending before this week's first day is passed over, and
                        ' the loop moves on to the next one.
                        If ToDate < myStart Then
                            'Ignore this Termin
                        Else
                            Dim deltaFrom = CInt(FromDate - myStart)
                            ' These start as Nothing for each appointment. Every branch that
                            ' flags a day also sets dum_varItem, so it is never read unset.
                            Dim dum_varItem As String = Nothing
                            Dim endtxt As String = Nothing

                            ' On this page the Exit For for late starts sits on the deltaFrom
                            ' test, before the flags are cleared.
                            If deltaFrom > 7 Then
                                Exit For
                            Else
                                ' deltaTo is 0 for a same-day entry and 2 for a timed entry from
                                ' Monday evening to Wednesday morning.
                                Dim deltaTo = CInt(ToDate - FromDate)

                                ' The flags are cleared for each appointment, so only the columns
                                ' it covers get an item.
                                Array.Clear(days, 0, days.Length)

                                Dim TerminNächstenTag As Boolean = False
                                If (ersterTermin.EndTime.Date - ersterTermin.StartTime.Date).Days > 0 Then TerminNächstenTag = True
                                Dim duration = ersterTermin.EndTime - ersterTermin.StartTime
                                ' The one-day flag is cleared before each test, so a value from an
                                ' earlier appointment cannot carry over.
                                _lastsExactlyOneDay = False
                                If duration.Days > 0 AndAlso duration.Days = 1 And duration.Hours = 0 And duration.Minutes = 0 Then _lastsExactlyOneDay = True
                                If deltaTo > 0 Then
                                    ' This reads as (deltaTo = 1 And IsAllDayEvent) Or
                                    ' _lastsExactlyOneDay, the same as on page 0.
                                    If deltaTo = 1 And ersterTermin.IsAllDayEvent Or _lastsExactlyOneDay Then
                                        ' A single-day all-day event or a timed entry of exactly
                                        ' one day gets a prefix and subject here, read with this
                                        ' page's own key.
                                        dum_varItem = ResourceVault.ReadEmbeddedString(35462) & _subjectText
                                        For jjj = FromDate To ToDate - 1
                                            ' i1 now serves as the column number; the today check
                                            ' has already read its first-day offset.
                                            i1 = CInt(jjj - myStart + 1)
                                            If i1 > 0 And i1 <= 7 Then
                                                days(i1) = True
                                            End If
                                        Next
                                    Else
                                        If ersterTermin.IsAllDayEvent Then
                                            ' A one-day shift gives the last day of an all-day
                                            ' event, because its EndTime is the midnight after
                                            ' that day.
                                            endtxt = ersterTermin.EndTime.AddDays(-1).ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35472) & endtxt
                                        Else
                                            endtxt = ersterTermin.EndTime.ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35484) & endtxt
                                            ' The end time is added only when it is not 00:00, so
                                            ' an entry ending at midnight shows the date alone.
                                            If ersterTermin.EndTime.Hour > 0 Or ersterTermin.EndTime.Minute > 0 Then
                                                endtxt = endtxt & ResourceVault.ReadEmbeddedString(35496) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35504))
                                                dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35510) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35518))
                                            End If
                                        End If
                                        Dim daysEndToUse As Double
                                        ' All-day events stop the day before ToDate; timed events
                                        ' include the day they end on.
                                        If ersterTermin.IsAllDayEvent Then
                                            daysEndToUse = ToDate - 1
                                        Else
                                            daysEndToUse = ToDate
                                        End If
                                        ' A five-day event that began two days before this week
                                        ' loops over all five days, and only the three that fall
                                        ' in columns 1 to 3 are flagged.
                                        For jjj = FromDate To daysEndToUse
                                            i1 = CInt(jjj - myStart + 1)
                                            If i1 > 0 And i1 <= 7 Then
                                                days(i1) = True
                                            End If
                                        Next
                                    End If
                                ElseIf FromDate >= myStart Then
                                    ' A same-day entry flags only its own column, from 1 to 7, or
                                    ' 8 when it starts on the day after the week.
                                    days(CInt(FromDate - myStart + 1)) = True
                                    dum_varItem = ersterTermin.StartTime.ToString(ResourceVault.ReadEmbeddedString(35524)) & ResourceVault.ReadEmbeddedString(35530) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35536))
                                    endtxt = dum_varItem
                                    dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35542) & _subjectText
                                End If

                                ' Each list box in _weekTwoContent is checked, and an item goes to
                                ' every list box whose column is flagged.
                                For Each dayListBox As ListBox In _weekTwoContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                                    ' Subtracting 7 maps this page's tags onto columns 1..7,
                                    ' so its list boxes must carry tags 8 to 14.
                                    i0 = Integer.Parse(CStr(dayListBox.Tag)) - 7

                                    ' With tags 8 to 14, i0 runs from 1 to 7, matching the flags
                                    ' set above.
                                    If days(i0) = True Then
                                        Dim lbItem As New ListBoxItem

                                        ' As on page 0, only the first character of
                                        ' dum_varItem picks the layout.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35550) Then
                                            ' The full-day layout on this page is built the same
                                            ' way as on page 0: a hollow bar and one text block.
                                            Dim txtBlockText As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef3 As New RowDefinition
                                            Dim rowDef4 As New RowDefinition
                                            Dim coldef3 As New ColumnDefinition
                                            Dim coldef4 As New ColumnDefinition
                                            coldef3.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef3)
                                            itemGrid.RowDefinitions.Add(rowDef4)
                                            itemGrid.ColumnDefinitions.Add(coldef3)
                                            itemGrid.ColumnDefinitions.Add(coldef4)

                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                Else
                                                    ' Without account colouring only the outline is
                                                    ' drawn, in colorWeekFullday.
                                                    .Stroke = MainPage.colorWeekFullday
                                                End If
                                            End With

                                            With txtBlockText
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText)
                                            txtBlockText.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        ElseIf dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35556) Then
                                            ' In the continuation layout, the endtxt row sits
                                            ' above the subject.
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            Dim txtImage As New Ellipse
                                            With txtImage  'Fortsetzung
                                                .Height = 8
                                                .Width = 8
                                                .Margin = New Thickness(0, 9, 0, 0)
                                                ' Here the dot is pinned to the top of its cell,
                                                ' where page 0 leaves its alignment unset.
                                                .VerticalAlignment = VerticalAlignment.Top

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFortsetzung
                                                    .Fill = MainPage.colorWeekFortsetzung
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        Else
                                            ' The standard layout is used when neither layout key
                                            ' matches the label's first character.
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    ' Without account colouring the solid bar takes
                                                    ' colorWeekStandard.
                                                    .Stroke = MainPage.colorWeekStandard
                                                    .Fill = MainPage.colorWeekStandard
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        End If
                                        ' The item's grid sits at the top of the item.
                                        lbItem.VerticalContentAlignment = VerticalAlignment.Top
                                        ' The item carries its Appointment in Tag here too.
                                        lbItem.Tag = ersterTermin

                                        Dim fulldayYesNo As Boolean = False
                                        ' This page reads its full-day colour key, 35562,
                                        ' separately from its layout key.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(35562) Then
                                            lbItem.Foreground = MainPage.colorWeekFullday
                                            fulldayYesNo = True
                                        ElseIf dum_varItem.Contains(ResourceVault.ReadEmbeddedString(35568)) Then      'Fortsetzung
                                            ' On this page the continuation colour also comes from
                                            ' a key found anywhere in the label.
                                            lbItem.Foreground = MainPage.colorWeekFortsetzung
                                        Else
                                            lbItem.Foreground = MainPage.colorWeekStandard
                                        End If
                                        ' Items for entries that have already ended are dimmed to
                                        ' 60 percent.
                                        If ersterTermin.EndTime < DateTime.Now Then
                                            lbItem.Opacity = 0.6
                                        End If

                                        ' All-day full-day items go to the top of the list box;
                                        ' other items are appended in list order.
                                        If ersterTermin.IsAllDayEvent And fulldayYesNo Then
                                            If dayListBox.Items.Count > 0 Then
                                                dayListBox.Items.Insert(0, lbItem)
                                            Else
                                                dayListBox.Items.Add(lbItem)
                                            End If
                                        Else
                                            dayListBox.Items.Add(lbItem)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' The first appointment that starts more than a day after this week ends
                        ' the scan for this page.
                        Exit For
                    End If
                Next

            ' Page 2 repeats the steps of page 0 against _weekThreeContent, with i2 as its counter
            ' and list box tags offset by 14.
            Case 2
                ' Page 2 has its own copies of these locals, and they are not shared with the
                ' other pages.
                Dim days() As Boolean
                Dim day As DayOfWeek
                Dim myStart As Double
                Dim istHeute As Boolean

                For Each component In _weekThreeContent.Children.Where(AddressOf IsTextBlock).Select(AddressOf AsUIElement)
                    ' i2 counts the text blocks in _weekThreeContent, starting from 0 on every
                    ' call.
                    i2 = i2 + 1
                    Dim lblTag As TextBlock = CType(component, TextBlock)
                    If i2 <= 7 Then
                        ' In week 5 the first title gets offset 28 and the seventh gets offset 34.
                        i0 = (MainPage.curWeek - 1) * 7 + i2 - 1
                        curDatum = StartDatum.AddDays(i0).ToString(dateFormat)
                        lblTag.Text = curDatum
                    Else
                        'Kopfdatum für Tag nach Woche erzeugen
                        i2 = (MainPage.curWeek - 1) * 7
                        ' For week 5, the heading covers offsets 28 to 34.
                        i0 = MainPage.curWeek * 7 - 1
                        ' This page's heading formats come from keys 35578 onward.
                        Dim datstart As String = StartDatum.AddDays(i2).ToString(ResourceVault.ReadEmbeddedString(35578), CultureInfo.CurrentCulture)
                        Dim datend As String = StartDatum.AddDays(i0).ToString(ResourceVault.ReadEmbeddedString(35584), CultureInfo.CurrentCulture)
                        _weekThreePortraitHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(35590) & datstart & ResourceVault.ReadEmbeddedString(35598) & datend
                        _weekThreeLandscapeHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(35608) & datstart & ResourceVault.ReadEmbeddedString(35616) & datend
                        ' As on the other pages, the text of the number must be at least six
                        ' characters long.
                        Dim week As Integer = GetIsoWeek(StartDatum.AddDays(i0)) - 1
                        _weekThreePortraitHeaderText = _weekThreePortraitHeaderText & ResourceVault.ReadEmbeddedString(35636) & week.ToString.Substring(4, 2)
                        _weekThreeLandscapeHeaderText = _weekThreeLandscapeHeaderText & ResourceVault.ReadEmbeddedString(35648) & week.ToString.Substring(4, 2)
                        ' The stored heading for the current layout is shown, and the other one
                        ' stays in its field.
                        If _layoutPhase = 0 Then
                            lblTag.Text = _weekThreePortraitHeaderText
                        Else
                            lblTag.Text = _weekThreeLandscapeHeaderText
                        End If
                    End If
                Next
                'Farben der Tage einstellen
                _weekThreeDay1Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35660)), Brush) '1
                ' Each of the seven titles is reset to a brush looked up by its own key.
                _weekThreeDay2Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35696)), Brush) '2
                _weekThreeDay3Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35732)), Brush) '3
                _weekThreeDay4Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35768)), Brush) '4
                _weekThreeDay5Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35804)), Brush) '5
                _weekThreeDay6Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35840)), Brush) '6
                _weekThreeDay7Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(35876)), Brush) '7
                ' i0 is the end of the today window; in week 5 that is offset 35.
                i0 = MainPage.curWeek * 7
                ' i2 holds the week's first-day offset only because the heading branch above
                ' set it.
                If DateTime.Now >= StartDatum.AddDays(i2) And DateTime.Now <= StartDatum.AddDays(i0) Then
                    istHeute = True
                Else
                    istHeute = False
                End If

                ' The highlighted title depends only on today's weekday, once istHeute is True.
                day = DateTime.Now.DayOfWeek
                If istHeute Then
                    Select Case day
                        Case DayOfWeek.Monday
                            _weekThreeDay1Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Tuesday
                            _weekThreeDay2Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Wednesday
                            _weekThreeDay3Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Thursday
                            _weekThreeDay4Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Friday
                            _weekThreeDay5Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Saturday
                            _weekThreeDay6Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Sunday
                            _weekThreeDay7Title.Foreground = MainPage.colormagenta
                    End Select
                End If

                ' As on page 0, HorizonForward must be at least 7 for index 8 to fit.
                ReDim days(MainPage.HorizonForward + 1)

                ' i0 is reset to this week's first-day offset before myStart is derived from it.
                i0 = (MainPage.curWeek - 1) * 7
                ' In week 5, myStart is Math.Floor(StartDatum.ToOADate) + 28.
                myStart = Math.Floor(StartDatum.ToOADate) + i0

                ' As on page 0, these two strings keep their text from one appointment to the
                ' next.
                Dim dum_varItem As String = Nothing
                Dim endtxt As String = Nothing
                ' myList must be sorted by ascending start, since the loop stops at the first
                ' appointment beyond the week.
                For Each ersterTermin As Appointment In MainPage.myList
                    ' FromDate and ToDate are day numbers with the time dropped.
                    Dim FromDate As Double = Math.Floor(ersterTermin.StartTime.ToOADate)
                    Dim ToDate As Double = Math.Floor(ersterTermin.EndTime.ToOADate)

                    ' When account colouring is on, the colour comes from the first account whose
                    ' name matches exactly.
                    If MainPage.AccountsFarbe = True Then
                        NewColor = MainPage.colorWeekStandard
                        For jj = 1 To MainPage.numAccounts
                            If ersterTermin.Account.Name = MainPage.AccountName(jj) Then
                                NewColor = MainPage.AccountColor(jj)
                                Exit For
                            End If
                        Next
                    End If
                    If ersterTermin.IsPrivate Then
                        _subjectText = _privateSubjectText
                    Else
                        _subjectText = ersterTermin.Subject
                    End If

                    ' An appointment is considered if it starts no later than the day after this
                    ' week.
                    If FromDate <= myStart + 7 Then
                        If ToDate < myStart Then
                            'Ignore this Termin
                        Else
                            Dim deltaFrom = CInt(FromDate - myStart)
                            ' deltaFrom is at most 7 once the start test above has passed.
                            If deltaFrom <= 7 Then
                                Dim deltaTo = CInt(ToDate - FromDate)

                                ' All flags are cleared before this appointment's columns are set.
                                Array.Clear(days, 0, days.Length)
                                Dim TerminNächstenTag As Boolean = False
                                If (ersterTermin.EndTime.Date - ersterTermin.StartTime.Date).Days > 0 Then TerminNächstenTag = True
                                Dim duration = ersterTermin.EndTime - ersterTermin.StartTime
                                _lastsExactlyOneDay = False
                                ' The one-day flag here follows the same rule as on page 0.
                                If duration.Days > 0 AndAlso duration.Days = 1 And duration.Hours = 0 And duration.Minutes = 0 Then _lastsExactlyOneDay = True
                                If deltaTo > 0 Then
                                    ' This reads as (deltaTo = 1 And IsAllDayEvent) Or
                                    ' _lastsExactlyOneDay.
                                    If deltaTo = 1 And ersterTermin.IsAllDayEvent Or _lastsExactlyOneDay Then
                                        ' The full-day label uses this page's key, 35912, followed
                                        ' by the subject.
                                        dum_varItem = ResourceVault.ReadEmbeddedString(35912) & _subjectText
                                        For jjj = FromDate To ToDate - 1
                                            ' i2 now holds a column number; myStart maps to column
                                            ' 1.
                                            i2 = CInt(jjj - myStart + 1)
                                            If i2 > 0 And i2 <= 7 Then
                                                days(i2) = True
                                            End If
                                        Next
                                    Else
                                        If ersterTermin.IsAllDayEvent Then
                                            ' An all-day event ending Friday 00:00 shows Thursday
                                            ' as its last day.
                                            endtxt = ersterTermin.EndTime.AddDays(-1).ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35922) & endtxt
                                        Else
                                            endtxt = ersterTermin.EndTime.ToString(dateFormat)
                                            ' A timed multi-day entry shows its actual end date,
                                            ' and its end time when that time is not midnight.
                                            dum_varItem = ResourceVault.ReadEmbeddedString(35934) & endtxt
                                            If ersterTermin.EndTime.Hour > 0 Or ersterTermin.EndTime.Minute > 0 Then
                                                endtxt = endtxt & ResourceVault.ReadEmbeddedString(35946) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35954))
                                                dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35960) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35968))
                                            End If
                                        End If
                                        Dim daysEndToUse As Double
                                        If ersterTermin.IsAllDayEvent Then
                                            ' An all-day event's flags stop one day before ToDate.
                                            daysEndToUse = ToDate - 1
                                        Else
                                            daysEndToUse = ToDate
                                        End If
                                        ' In week 5, an entry from myStart + 5 to myStart + 9
                                        ' flags columns 6 and 7 only.
                                        For jjj = FromDate To daysEndToUse
                                            i2 = CInt(jjj - myStart + 1)
                                            If i2 > 0 And i2 <= 7 Then
                                                days(i2) = True
                                            End If
                                        Next
                                    End If
                                ElseIf FromDate >= myStart Then
                                    ' A same-day entry on the week's third day flags days(3).
                                    days(CInt(FromDate - myStart + 1)) = True
                                    dum_varItem = ersterTermin.StartTime.ToString(ResourceVault.ReadEmbeddedString(35974)) & ResourceVault.ReadEmbeddedString(35980) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(35986))
                                    endtxt = dum_varItem
                                    dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(35992) & _subjectText
                                End If

                                ' Page 2's list boxes are in _weekThreeContent.
                                For Each dayListBox As ListBox In _weekThreeContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                                    ' Subtracting 14 maps this page's tags onto columns 1..7,
                                    ' so its list boxes must carry tags 15 to 21.
                                    i0 = Integer.Parse(CStr(dayListBox.Tag)) - 14

                                    ' Only list boxes whose column is flagged get a new item for
                                    ' this appointment.
                                    If days(i0) = True Then
                                        Dim lbItem As New ListBoxItem

                                        ' The first character of the label decides the layout,
                                        ' compared with key 36000.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36000) Then
                                            Dim txtBlockText As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef3 As New RowDefinition
                                            Dim rowDef4 As New RowDefinition
                                            Dim coldef3 As New ColumnDefinition
                                            Dim coldef4 As New ColumnDefinition
                                            coldef3.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef3)
                                            itemGrid.RowDefinitions.Add(rowDef4)
                                            itemGrid.ColumnDefinitions.Add(coldef3)
                                            itemGrid.ColumnDefinitions.Add(coldef4)

                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center
                                                ' With account colouring, the hollow bar's outline
                                                ' takes the appointment's account colour.
                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFullday
                                                End If
                                            End With

                                            With txtBlockText
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText)
                                            txtBlockText.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        ElseIf dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36006) Then
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The continuation dot is 8 by 8 pixels and pinned to
                                            ' the top of its cell.
                                            Dim txtImage As New Ellipse
                                            With txtImage   'Fortsetzung
                                                .Height = 8
                                                .Width = 8
                                                .Margin = New Thickness(0, 9, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFortsetzung
                                                    .Fill = MainPage.colorWeekFortsetzung
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        Else
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The standard bar is solid, drawn in the account
                                            ' colour or colorWeekStandard.
                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center
                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekStandard
                                                    .Fill = MainPage.colorWeekStandard
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)


                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        End If
                                        ' The grid sits at the top of the item.
                                        lbItem.VerticalContentAlignment = VerticalAlignment.Top
                                        ' The Appointment is attached to the item through Tag.
                                        lbItem.Tag = ersterTermin

                                        Dim fulldayYesNo As Boolean = False
                                        ' A full-day match sets colorWeekFullday and marks the
                                        ' item for insertion at the top.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36012) Then
                                            lbItem.Foreground = MainPage.colorWeekFullday
                                            fulldayYesNo = True
                                        ElseIf dum_varItem.Contains(ResourceVault.ReadEmbeddedString(36018)) Then      'Fortsetzung
                                            ' A match on the continuation key anywhere in the
                                            ' label sets colorWeekFortsetzung.
                                            lbItem.Foreground = MainPage.colorWeekFortsetzung
                                        Else
                                            lbItem.Foreground = MainPage.colorWeekStandard
                                        End If
                                        ' An entry that ended before the current time is dimmed.
                                        If ersterTermin.EndTime < DateTime.Now Then
                                            lbItem.Opacity = 0.6
                                        End If


                                        ' All-day full-day items go first; each new one goes
                                        ' before those already there.
                                        If ersterTermin.IsAllDayEvent And fulldayYesNo Then
                                            If dayListBox.Items.Count > 0 Then
                                                dayListBox.Items.Insert(0, lbItem)
                                            Else
                                                dayListBox.Items.Add(lbItem)
                                            End If
                                        Else
                                            dayListBox.Items.Add(lbItem)
                                        End If
                                    End If
                                Next
                            Else
                                Exit For
                            End If
                        End If
                    Else
                        ' The scan of myList for page 2 stops at the first appointment starting
                        ' too late.
                        Exit For
                    End If
                Next
            ' Page 3 repeats the steps of page 0 against _weekFourContent, with i3 as its counter
            ' and list box tags offset by 21.
            Case 3
                ' Page 3 keeps its own copies of these locals.
                Dim days() As Boolean
                Dim day As DayOfWeek
                Dim myStart As Double
                Dim istHeute As Boolean

                For Each component In _weekFourContent.Children.Where(AddressOf IsTextBlock).Select(AddressOf AsUIElement)
                    ' i3 counts the text blocks in _weekFourContent.
                    i3 = i3 + 1
                    Dim lblTag As TextBlock = CType(component, TextBlock)
                    If i3 <= 7 Then
                        ' In week 4, the titles get offsets 21 to 27.
                        i0 = (MainPage.curWeek - 1) * 7 + i3 - 1
                        curDatum = StartDatum.AddDays(i0).ToString(dateFormat)
                        lblTag.Text = curDatum
                    Else
                        'Kopfdatum für Tag nach Woche erzeugen
                        i3 = (MainPage.curWeek - 1) * 7
                        ' For week 4, the heading's last-day offset is 27.
                        i0 = MainPage.curWeek * 7 - 1

                        ' The heading formats on this page come from keys 36028 onward.
                        Dim datstart As String = StartDatum.AddDays(i3).ToString(ResourceVault.ReadEmbeddedString(36028), CultureInfo.CurrentCulture)
                        Dim datend As String = StartDatum.AddDays(i0).ToString(ResourceVault.ReadEmbeddedString(36034), CultureInfo.CurrentCulture)
                        _weekFourPortraitHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(36040) & datstart & ResourceVault.ReadEmbeddedString(36048) & datend
                        _weekFourLandscapeHeaderText = _cultureTitle & ResourceVault.ReadEmbeddedString(36058) & datstart & ResourceVault.ReadEmbeddedString(36066) & datend
                        ' The week number in the heading comes from the week's last day, minus
                        ' one, as on the other pages.
                        Dim week As Integer = GetIsoWeek(StartDatum.AddDays(i0)) - 1
                        _weekFourPortraitHeaderText = _weekFourPortraitHeaderText & ResourceVault.ReadEmbeddedString(36086) & week.ToString.Substring(4, 2)
                        _weekFourLandscapeHeaderText = _weekFourLandscapeHeaderText & ResourceVault.ReadEmbeddedString(36098) & week.ToString.Substring(4, 2)
                        ' _layoutPhase 0 selects the portrait heading.
                        If _layoutPhase = 0 Then
                            lblTag.Text = _weekFourPortraitHeaderText
                        Else
                            lblTag.Text = _weekFourLandscapeHeaderText
                        End If
                    End If
                Next
                'Farben der Tage einstellen
                _weekFourDay1Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36110)), Brush) '1
                ' The titles on page 3 are reset from resource keys 36110 onward.
                _weekFourDay2Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36146)), Brush) '2
                _weekFourDay3Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36182)), Brush) '3
                _weekFourDay4Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36218)), Brush) '4
                _weekFourDay5Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36254)), Brush) '5
                weekFourDay6Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36290)), Brush) '6
                weekFourDay7Title.Foreground = CType(Application.Current.Resources(ResourceVault.ReadEmbeddedString(36326)), Brush) '7
                ' i0 is the end of the today window; in week 4 that is offset 28.
                i0 = MainPage.curWeek * 7
                ' i3 holds the week's first-day offset only because the heading branch above
                ' set it.
                If DateTime.Now >= StartDatum.AddDays(i3) And DateTime.Now <= StartDatum.AddDays(i0) Then
                    istHeute = True
                Else
                    istHeute = False
                End If

                ' Today's weekday picks the title, in the fixed order from Monday to Sunday.
                day = DateTime.Now.DayOfWeek
                If istHeute Then
                    Select Case day
                        Case DayOfWeek.Monday
                            _weekFourDay1Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Tuesday
                            _weekFourDay2Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Wednesday
                            _weekFourDay3Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Thursday
                            _weekFourDay4Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Friday
                            _weekFourDay5Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Saturday
                            weekFourDay6Title.Foreground = MainPage.colormagenta
                        Case DayOfWeek.Sunday
                            weekFourDay7Title.Foreground = MainPage.colormagenta
                    End Select
                End If

                ' As on page 0, HorizonForward must be at least 7 for index 8 to fit.
                ReDim days(MainPage.HorizonForward + 1)

                ' i0 goes back to this week's first-day offset.
                i0 = (MainPage.curWeek - 1) * 7
                ' In week 4, myStart is Math.Floor(StartDatum.ToOADate) + 21.
                myStart = Math.Floor(StartDatum.ToOADate) + i0

                ' These strings are declared outside the loop, as on pages 0 and 2.
                Dim dum_varItem As String = Nothing
                Dim endtxt As String = Nothing
                ' myList must be sorted by ascending start, since the loop stops at the first
                ' appointment beyond the week.
                For Each ersterTermin As Appointment In MainPage.myList
                    ' Day numbers without the time of day are what the range checks below compare.
                    Dim FromDate As Double = Math.Floor(ersterTermin.StartTime.ToOADate)
                    Dim ToDate As Double = Math.Floor(ersterTermin.EndTime.ToOADate)


                    ' The account colour is chosen again for every appointment.
                    If MainPage.AccountsFarbe = True Then
                        NewColor = MainPage.colorWeekStandard
                        For jj = 1 To MainPage.numAccounts
                            If ersterTermin.Account.Name = MainPage.AccountName(jj) Then
                                NewColor = MainPage.AccountColor(jj)
                                Exit For
                            End If
                        Next
                    End If
                    If ersterTermin.IsPrivate Then
                        _subjectText = _privateSubjectText
                    Else
                        _subjectText = ersterTermin.Subject
                    End If

                    ' Appointments starting after the day following this week end the loop at the
                    ' Exit For further down.
                    If FromDate <= myStart + 7 Then
                        If ToDate < myStart Then
                            'Ignore this Termin
                        Else
                            ' deltaFrom is negative for appointments that began before this week.
                            Dim deltaFrom = CInt(FromDate - myStart)
                            If deltaFrom > 7 Then
                                Exit For
                            Else
                                Dim deltaTo = CInt(ToDate - FromDate)

                                ' The flags are cleared for each appointment.
                                Array.Clear(days, 0, days.Length)

                                Dim TerminNächstenTag As Boolean = False
                                If (ersterTermin.EndTime.Date - ersterTermin.StartTime.Date).Days > 0 Then TerminNächstenTag = True
                                Dim duration = ersterTermin.EndTime - ersterTermin.StartTime
                                _lastsExactlyOneDay = False
                                ' The one-day rule matches the other pages.
                                If duration.Days > 0 AndAlso duration.Days = 1 And duration.Hours = 0 And duration.Minutes = 0 Then _lastsExactlyOneDay = True
                                If deltaTo > 0 Then
                                    ' This reads as (deltaTo = 1 And IsAllDayEvent) Or
                                    ' _lastsExactlyOneDay.
                                    If deltaTo = 1 And ersterTermin.IsAllDayEvent Or _lastsExactlyOneDay Then
                                        ' The full-day label on page 3 uses key 36362.
                                        dum_varItem = ResourceVault.ReadEmbeddedString(36362) & _subjectText
                                        For jjj = FromDate To ToDate - 1
                                            ' i3 becomes the column number; myStart + 2 gives
                                            ' column 3.
                                            i3 = CInt(jjj - myStart + 1)
                                            If i3 > 0 And i3 <= 7 Then
                                                days(i3) = True
                                            End If
                                        Next
                                    Else
                                        If ersterTermin.IsAllDayEvent Then
                                            ' An all-day event's last shown day is one day before
                                            ' its EndTime.
                                            endtxt = ersterTermin.EndTime.AddDays(-1).ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(36372) & endtxt
                                        Else
                                            endtxt = ersterTermin.EndTime.ToString(dateFormat)
                                            dum_varItem = ResourceVault.ReadEmbeddedString(36384) & endtxt
                                            If ersterTermin.EndTime.Hour > 0 Or ersterTermin.EndTime.Minute > 0 Then
                                                endtxt = endtxt & ResourceVault.ReadEmbeddedString(36396) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(36404))
                                                dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(36410) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(36418))
                                            End If
                                        End If
                                        Dim daysEndToUse As Double
                                        If ersterTermin.IsAllDayEvent Then
                                            daysEndToUse = ToDate - 1
                                        Else
                                            daysEndToUse = ToDate
                                        End If
                                        ' A timed multi-day entry also flags the day it ends on.
                                        For jjj = FromDate To daysEndToUse
                                            i3 = CInt(jjj - myStart + 1)
                                            If i3 > 0 And i3 <= 7 Then
                                                days(i3) = True
                                            End If
                                        Next
                                    End If
                                ElseIf FromDate >= myStart Then
                                    ' A same-day entry flags its own column.
                                    days(CInt(FromDate - myStart + 1)) = True
                                    dum_varItem = ersterTermin.StartTime.ToString(ResourceVault.ReadEmbeddedString(36424)) & ResourceVault.ReadEmbeddedString(36430) & ersterTermin.EndTime.ToString(ResourceVault.ReadEmbeddedString(36436))
                                    endtxt = dum_varItem
                                    dum_varItem = dum_varItem & ResourceVault.ReadEmbeddedString(36442) & _subjectText
                                End If

                                ' Page 3's list boxes are in _weekFourContent.
                                For Each dayListBox As ListBox In _weekFourContent.Children.Where(AddressOf IsListBox).Select(AddressOf AsUIElement)
                                    ' Subtracting 21 maps this page's tags onto columns 1..7,
                                    ' so its list boxes must carry tags 22 to 28.
                                    i0 = Integer.Parse(CStr(dayListBox.Tag)) - 21

                                    ' With tags 22 to 28, i0 covers columns 1 to 7.
                                    If days(i0) = True Then
                                        Dim lbItem As New ListBoxItem

                                        ' The layout is chosen by comparing the label's first
                                        ' character with key 36450.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36450) Then
                                            Dim txtBlockText As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef3 As New RowDefinition
                                            Dim rowDef4 As New RowDefinition
                                            Dim coldef3 As New ColumnDefinition
                                            Dim coldef4 As New ColumnDefinition
                                            coldef3.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef3)
                                            itemGrid.RowDefinitions.Add(rowDef4)
                                            itemGrid.ColumnDefinitions.Add(coldef3)
                                            itemGrid.ColumnDefinitions.Add(coldef4)

                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFullday
                                                End If
                                            End With

                                            With txtBlockText
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText)
                                            txtBlockText.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        ElseIf dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36456) Then
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid
                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The dot for continuation entries, pinned to the top
                                            ' of its cell.
                                            Dim txtImage As New Ellipse
                                            With txtImage  'Fortsetzung
                                                .Height = 8
                                                .Width = 8
                                                .Margin = New Thickness(0, 9, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekFortsetzung
                                                    .Fill = MainPage.colorWeekFortsetzung
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        Else
                                            Dim txtBlockText1 As New TextBlock
                                            Dim txtBlockText2 As New TextBlock
                                            Dim itemGrid As New Grid

                                            Dim rowDef1 As New RowDefinition
                                            Dim rowDef2 As New RowDefinition
                                            Dim coldef1 As New ColumnDefinition
                                            Dim coldef2 As New ColumnDefinition
                                            coldef1.Width = New GridLength(imageheightweek3, GridUnitType.Pixel)

                                            itemGrid.RowDefinitions.Add(rowDef1)
                                            itemGrid.RowDefinitions.Add(rowDef2)
                                            itemGrid.ColumnDefinitions.Add(coldef1)
                                            itemGrid.ColumnDefinitions.Add(coldef2)

                                            ' The standard solid bar, 14 by 6 pixels.
                                            Dim txtImage2 As New Rectangle
                                            With txtImage2  ' Image
                                                .Height = 14
                                                .Width = 6
                                                .Margin = New Thickness(0, 6, 0, 0)
                                                .VerticalAlignment = VerticalAlignment.Top
                                                .HorizontalAlignment = HorizontalAlignment.Center

                                                If MainPage.AccountsFarbe Then
                                                    .Stroke = NewColor
                                                    .Fill = NewColor
                                                Else
                                                    .Stroke = MainPage.colorWeekStandard
                                                    .Fill = MainPage.colorWeekStandard
                                                End If
                                            End With

                                            With txtBlockText2
                                                .Text = endtxt
                                                .TextWrapping = TextWrapping.Wrap
                                                .SetValue(Grid.RowProperty, 0)
                                                .SetValue(Grid.ColumnProperty, 1)
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            itemGrid.Children.Add(txtImage2)
                                            itemGrid.Children.Add(txtBlockText1)
                                            itemGrid.Children.Add(txtBlockText2)

                                            With txtBlockText1
                                                .Text = _subjectText
                                                .TextWrapping = TextWrapping.Wrap
                                                .FontSize = MainPage.Weekfontsize
                                            End With

                                            Try
                                                For Each farbÄnderungWord As ColorItem In MainPage.WortListe
                                                    If txtBlockText1.Text.Contains(farbÄnderungWord.Text) Then
                                                        txtBlockText1.Foreground = farbÄnderungWord.Color
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                            txtBlockText1.SetValue(Grid.RowProperty, 1)
                                            txtBlockText1.SetValue(Grid.ColumnProperty, 1)

                                            lbItem.Content = itemGrid
                                        End If
                                        ' The grid sits at the top of the item.
                                        lbItem.VerticalContentAlignment = VerticalAlignment.Top
                                        lbItem.Tag = ersterTermin

                                        Dim fulldayYesNo As Boolean = False
                                        ' The full-day colour test uses key 36462 on this page.
                                        If dum_varItem.Substring(0, 1) = ResourceVault.ReadEmbeddedString(36462) Then
                                            lbItem.Foreground = MainPage.colorWeekFullday
                                            fulldayYesNo = True
                                        ElseIf dum_varItem.Contains(ResourceVault.ReadEmbeddedString(36468)) Then      'Fortsetzung
                                            lbItem.Foreground = MainPage.colorWeekFortsetzung
                                        Else
                                            lbItem.Foreground = MainPage.colorWeekStandard
                                        End If
                                        ' Entries that have ended are dimmed to 60 percent.
                                        If ersterTermin.EndTime < DateTime.Now Then
                                            lbItem.Opacity = 0.6
                                        End If

                                        ' Full-day all-day items are placed first in the list box.
                                        If ersterTermin.IsAllDayEvent And fulldayYesNo Then
                                            If dayListBox.Items.Count > 0 Then
                                                dayListBox.Items.Insert(0, lbItem)
                                            Else
                                                dayListBox.Items.Add(lbItem)
                                            End If
                                        Else
                                            dayListBox.Items.Add(lbItem)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' The first appointment starting too late ends page 3's scan.
                        Exit For
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' This is the Where filter used for every list box loop. It keeps an element only if it is a
    ''' ListBox, which is what makes the CType and As ListBox conversions in those loops succeed.
    ''' </summary>
    Private Shared Function IsListBox(ByVal x As UIElement) As Boolean
        Return TypeOf x Is ListBox
    End Function

    ''' <summary>
    ''' This is the Where filter for the title and heading loops. It keeps only TextBlock elements,
    ''' so other children of the panel, such as list boxes, do not shift the text block count.
    ''' </summary>
    Private Shared Function IsTextBlock(ByVal x As UIElement) As Boolean
        Return TypeOf x Is TextBlock
    End Function

    ''' <summary>
    ''' This is the identity projection used after each Where. It returns every element unchanged,
    ''' so the loops see exactly the filtered children, in their original order.
    ''' </summary>
    Private Shared Function AsUIElement(ByVal x As UIElement) As UIElement
        Return x
    End Function

End Class
