Imports Microsoft.Phone.Controls
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Turns an entry's start or end into display text. When the parameter holds the marker checked
    ''' below, the value is stored in AppStartTermin as the entry's start, and its date is returned,
    ''' plus a time when it has one. Any other parameter treats the value as the entry's end and
    ''' measures it against that stored start and against Date.Now. For one entry, the start call
    ''' must therefore come first; otherwise the end is measured against whatever start an earlier
    ''' call stored.
    ''' </summary>
    Public Function Formatieren(ByVal value As Object, ByVal parameter As Object) As Object
        Dim i As String = TryCast(parameter, String)
        Dim dat As Date = CDate(value)
        Dim ts As TimeSpan
        ' Holds exactly one day. Only the whole-day branch below uses it, to shift time measured
        ' from the end back to the start.
        Dim tsminusone As New TimeSpan(1, 0, 0, 0)
        Dim Text As String = Nothing
        ' The current culture drives every date format below, so names and order follow the
        ' phone's settings.
        Dim loc As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        ' A parameter containing this marker makes the value the entry's start. The parameter must
        ' be a non-null String, or Contains throws; CDate above throws if value is not a date.
        If i.Contains(Localization.ResourceVault.ReadEmbeddedString(17974)) Then
            ' This is the only place that sets the start. The value outlives this call, and the
            ' end branch below reads it.
            AppStartTermin = dat

            If dat.Hour > 0 Then
                i = Localization.ResourceVault.ReadEmbeddedString(17980)
            Else
                i = Localization.ResourceVault.ReadEmbeddedString(17994)
            End If

            Text = dat.ToString(Localization.ResourceVault.ReadEmbeddedString(18008), loc)

            ' A time is appended only when the start has a nonzero hour or minute; seconds are
            ' ignored.
            If (AppStartTermin.Hour > 0 Or AppStartTermin.Minute > 0) Then
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18014) & dat.ToString(Localization.ResourceVault.ReadEmbeddedString(18022), loc)
            End If

            ' A start call ends here, so it never compares anything with Date.Now.
            Return Text
        End If

        Dim initial As Date = dat
        ' Set only when the duration has zero whole hours, so the minutes written later get no
        ' separator in front of them.
        Dim fromNow As Boolean = False
        ' Example: start 10:00 and end 15:30 the same day give 05:30:00, so Days is 0 and the
        ' same-day branch runs.
        Dim tsinitialminusstart As TimeSpan = initial - AppStartTermin
        ' Days truncates toward zero, so any span shorter than 24 hours lands here, including one
        ' of 23:59.
        If tsinitialminusstart.Days = 0 Then
            i = Localization.ResourceVault.ReadEmbeddedString(18028)
            ' With less than a day between start and end, equal Day numbers imply the same
            ' calendar date.
            If AppStartTermin.Day = dat.Day Then
                i = Localization.ResourceVault.ReadEmbeddedString(18042)
                Text = AppStartTermin.ToString(Localization.ResourceVault.ReadEmbeddedString(18056), loc)
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18062) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18072), loc)
            Else
                ' Different Day numbers less than a day apart mean the entry crosses midnight.
                ' Example: the 14th at 22:00 to the 15th at 02:00 lasts 04:00, so Days is 0 but
                ' the Day numbers differ. The end's date is shown, and its time only when the
                ' start has one.
                Text = Localization.ResourceVault.ReadEmbeddedString(18078) & dat.ToString(Localization.ResourceVault.ReadEmbeddedString(18090), loc)
                If AppStartTermin.Hour > 0 Or AppStartTermin.Minute > 0 Then
                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18096) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18104), loc)
                End If
            End If
            ' Nothing is appended before the entry starts; the text then holds only the date part.
            If Date.Now > AppStartTermin Then
                ' Once the end has passed, the text says how long ago it ended, measured from the
                ' end and not from the start.
                If Date.Now > initial Then
                    ts = Date.Now - initial
                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18110)
                    ' Under a day past, only hours or only minutes are shown. From two days on,
                    ' only days are shown.
                    Select Case ts.Days
                        ' Example: 45 minutes past the end gives Hours 0, so 45 with MinutesSuffix
                        ' is written. At 3 hours 20 past, Hours is 3 and the minutes are dropped.
                        Case 0
                            If ts.Hours = 0 Then
                                Text = Text & ts.Minutes.ToString & MinutesSuffix
                            ElseIf ts.Hours > 0 Then
                                Text = Text & ts.Hours.ToString & HoursPlural
                            End If
                        ' Between one and two days past, the hours follow the day. Example:
                        ' 1.05:00 gives 1 with DaySingular, then 5 with HoursPlural; an exact
                        ' 1.00:00 adds no hours.
                        Case 1
                            Text = Text & ts.Days.ToString & DaySingular
                            If ts.Hours = 1 Then
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18120) & ts.Hours.ToString & HourSingular
                            ElseIf ts.Hours > 1 Then
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18128) & ts.Hours.ToString & HoursPlural
                            End If
                        Case Is > 1
                            Text = Text & ts.Days.ToString & DayPlural
                    End Select
                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18136) & RelativeSuffix & Localization.ResourceVault.ReadEmbeddedString(18142)
                Else
                    ' The entry has started but not ended. The duration comes first, then the time
                    ' left until the end.
                    ts = initial - Date.Now
                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18148)
                    ' Hours and minutes here come from the duration, not from the time remaining.
                    ' Zero hours sets fromNow, so minutes follow without the hour separator.
                    Select Case tsinitialminusstart.Hours
                        Case 0
                            fromNow = True
                        Case 1
                            Text = Text & tsinitialminusstart.Hours.ToString & HourSingular
                        Case Is > 1
                            Text = Text & tsinitialminusstart.Hours.ToString & HoursPlural
                    End Select

                    ' Example: a 1:30 entry gives 1 with HourSingular, then the separator and 30
                    ' minutes. A 0:45 entry has set fromNow and writes 45 minutes alone.
                    If (tsinitialminusstart.Minutes > 0) Then
                        If fromNow = True Then
                            Text = Text & tsinitialminusstart.Minutes.ToString & MinutesSuffix
                        Else
                            Text = Text & Localization.ResourceVault.ReadEmbeddedString(18158) & tsinitialminusstart.Minutes.ToString & MinutesSuffix
                        End If
                    End If
                    ' ts is not negative here because the entry has not ended yet.
                    If ts.TotalMinutes <= 0 Then
                        ' Reached only when Date.Now equals the end exactly, since the earlier
                        ' test sends any later moment to the other branch.
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18166)
                    Else
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18172)
                    End If

                    ' The entry lasts under a day and has already started, so less than a day
                    ' remains and ts.Days is zero.
                    If ts.Hours = 0 Then
                        ' With less than a minute left, nothing is appended after the connecting
                        ' text.
                        If ts.Minutes > 0 Then
                            Text = Text & ts.Minutes.ToString & MinutesSuffix & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18180)
                        End If
                    Else
                        ' Example: 2:05 left gives 2 with HoursPlural, then the separator and 5
                        ' minutes. Exactly 1:00 left gives 1 with HourSingular and no minutes.
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18186) & ts.Hours.ToString
                        If ts.Hours = 1 Then
                            Text = Text & HourSingular
                        Else
                            Text = Text & HoursPlural
                        End If
                        If ts.Minutes > 0 Then
                            Text = Text & Localization.ResourceVault.ReadEmbeddedString(18194) & ts.Minutes.ToString & MinutesSuffix & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18202)
                        Else
                            Text = Text & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18208)
                        End If
                    End If
                End If
            End If
        Else
            ' Spans of a full day or more land here. So do spans that run a day or more backwards,
            ' because Days is then negative.
            i = Localization.ResourceVault.ReadEmbeddedString(18214)
            If AppStartTermin.Hour > 0 Or AppStartTermin.Minute > 0 Then
                ' A start with a time shows the end's date and the end's time; only the end's
                ' values are formatted in this text.
                Text = Localization.ResourceVault.ReadEmbeddedString(18228) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18240), loc) & Localization.ResourceVault.ReadEmbeddedString(18246) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18254), loc)
            ElseIf initial.Hour > 0 Or initial.Minute > 0 Then
                ' A midnight start with an end that has a time shows the end's date followed by
                ' its time.
                Text = Localization.ResourceVault.ReadEmbeddedString(18260) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18272), loc)
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18278) & initial.ToString(Localization.ResourceVault.ReadEmbeddedString(18286), loc)
            Else
                ' Start and end both fall on midnight, so the end is shown one day earlier.
                Text = Localization.ResourceVault.ReadEmbeddedString(18292) & initial.AddDays(-1).ToString(Localization.ResourceVault.ReadEmbeddedString(18304), loc)
            End If

            ' Applies only when the entry lasts exactly one day and starts exactly at midnight,
            ' seconds included.
            If tsinitialminusstart.Days = 1 And tsinitialminusstart.Hours = 0 And tsinitialminusstart.Minutes = 0 Then
                If AppStartTermin.Hour = 0 And AppStartTermin.Minute = 0 And AppStartTermin.Second = 0 Then
                    ' MidnightText replaces all the date text built above. A one-day midnight
                    ' entry therefore shows only this text, plus the elapsed part once the entry
                    ' is over.
                    Text = MidnightText
                    If Date.Now > initial Then
                        ts = Date.Now - initial
                        ' Adding one day turns time since the end into time since the midnight
                        ' start. Example: 3 hours past the end gives 1.03:00, so Days is 1.
                        ts = ts.Add(tsminusone)
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18310)
                        ' Example: 30 hours after the end gives 1.06:00, and adding a day makes it
                        ' 2.06:00. Days is then 2, so DayPlural is used and the hours are dropped.
                        Select Case ts.Days
                            Case 0
                                If ts.Hours = 0 Then
                                    Text = Text & ts.Hours.ToString & HourSingular
                                ElseIf ts.Hours > 0 Then
                                    Text = Text & ts.Hours.ToString & HoursPlural
                                End If
                            Case 1
                                Text = Text & ts.Days.ToString & DaySingular
                            Case Is > 1
                                Text = Text & ts.Days.ToString & DayPlural
                        End Select

                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18320) & RelativeSuffix & Localization.ResourceVault.ReadEmbeddedString(18326)
                    End If
                End If
            ElseIf Date.Now > AppStartTermin Then
                ts = initial - Date.Now
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18332)
                ' Example: a 2.03:15 duration gives 2 with DayPlural, then 3 with HoursPlural and
                ' 15 minutes, each behind its own separator. Zero hours or zero minutes add
                ' nothing.
                Select Case tsinitialminusstart.Days
                    Case 1
                        Text = Text & tsinitialminusstart.Days.ToString & DaySingular
                    Case Is > 1
                        Text = Text & tsinitialminusstart.Days.ToString & DayPlural
                End Select
                Select Case tsinitialminusstart.Hours
                    Case 1
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18342) & tsinitialminusstart.Hours.ToString & HourSingular
                    Case Is > 1
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18350) & tsinitialminusstart.Hours.ToString & HoursPlural
                End Select

                If tsinitialminusstart.Minutes > 0 Then
                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18358) & tsinitialminusstart.Minutes.ToString & MinutesSuffix
                End If

                ' A negative ts means the end is already past. Every component of a negative
                ' TimeSpan is negative, so counts are multiplied by -1 before display. Example:
                ' -1.05:00 gives Days -1, shown as 1.
                If ts.TotalDays < 0 Then
                    Select Case ts.Days
                        Case Is < 0
                            If ts.Days = -1 Then
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18366) & Environment.NewLine & Localization.ResourceVault.ReadEmbeddedString(18372) & (-1 * ts.Days) & DaySingular & Localization.ResourceVault.ReadEmbeddedString(18378) & RelativeSuffix & Localization.ResourceVault.ReadEmbeddedString(18384)
                            Else
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18390) & Environment.NewLine & Localization.ResourceVault.ReadEmbeddedString(18396) & (-1 * ts.Days) & DayPlural & Localization.ResourceVault.ReadEmbeddedString(18402) & RelativeSuffix & Localization.ResourceVault.ReadEmbeddedString(18408)
                            End If
                        ' Less than a day past the end. Example: ending 40 minutes ago gives
                        ' -00:40, so Hours is 0 and Minutes is -40, shown as 40. Ending 2:10 ago
                        ' shows 2 hours and 10 minutes.
                        Case 0
                            If ts.Hours = 0 Then
                                If ts.Minutes < 0 Then
                                    Text = Text & (-1 * ts.Minutes) & MinutesSuffix & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18414)
                                End If
                            Else
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18420) & (-1 * ts.Hours.ToString)
                                If ts.Hours = -1 Then
                                    Text = Text & HourSingular
                                Else
                                    Text = Text & HoursPlural
                                End If
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18438) & (-1 * ts.Minutes.ToString) & MinutesSuffix & Localization.ResourceVault.ReadEmbeddedString(18446) & RelativeSuffix & Localization.ResourceVault.ReadEmbeddedString(18452)
                            End If
                    End Select

                ElseIf ts.TotalDays > 0 Then
                    Select Case ts.Days
                        ' Example: 5:20 left gives 5 with HoursPlural and 20 minutes. Under one
                        ' minute left adds nothing.
                        Case 0
                            If ts.Hours = 0 Then
                                If ts.Minutes > 0 Then
                                    Text = Text & ts.Minutes.ToString & MinutesSuffix & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18458)
                                End If
                            Else
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18464) & ts.Hours.ToString
                                If ts.Hours = 1 Then
                                    Text = Text & HourSingular
                                Else
                                    Text = Text & HoursPlural
                                End If
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18482) & ts.Minutes.ToString & MinutesSuffix & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18490)
                            End If
                        ' Example: 1.04:00 left gives 1 with DaySingular and 4 with HoursPlural.
                        ' Zero hours or zero minutes are skipped.
                        Case Is > 0
                            Select Case ts.Days
                                Case 1
                                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18496) & ts.Days.ToString & DaySingular
                                Case Is > 1
                                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18514) & ts.Days.ToString & DayPlural
                            End Select

                            Select Case ts.Hours
                                Case 1
                                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18532) & ts.Hours.ToString & HourSingular
                                Case Is > 1
                                    Text = Text & Localization.ResourceVault.ReadEmbeddedString(18540) & ts.Hours.ToString & HoursPlural
                            End Select

                            If ts.Minutes > 0 Then
                                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18548) & ts.Minutes.ToString & MinutesSuffix
                            End If

                            Text = Text & TimeSuffix & Localization.ResourceVault.ReadEmbeddedString(18556)
                    End Select
                End If
            ElseIf (tsinitialminusstart.Hours > 0 Or tsinitialminusstart.Minutes > 0) Then
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18562) & tsinitialminusstart.Days.ToString
                If tsinitialminusstart.Days > 1 Then
                    Text = Text & DayPlural
                Else
                    Text = Text & DaySingular
                End If
                ' Example: 3.02:00 gives 3 with DayPlural and 2 with HoursPlural. One hour falls
                ' to Case Else and gets HourSingular. Zero hours with some minutes takes the Case
                ' 0 text and leaves out the minutes.
                Select Case tsinitialminusstart.Hours
                    Case 0
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18572)
                    Case Is > 1
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18578) & tsinitialminusstart.Hours.ToString
                        Text = Text & HoursPlural & Localization.ResourceVault.ReadEmbeddedString(18586)
                    Case Else
                        Text = Text & Localization.ResourceVault.ReadEmbeddedString(18592) & tsinitialminusstart.Hours.ToString
                        Text = Text & HourSingular & Localization.ResourceVault.ReadEmbeddedString(18600)
                End Select
            Else
                ' Example: exactly 2.00:00 gives 2 with DayPlural, and exactly one day gives 1
                ' with DaySingular.
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18606) & tsinitialminusstart.Days.ToString
                If tsinitialminusstart.Days > 1 Then
                    Text = Text & DayPlural
                Else
                    Text = Text & DaySingular
                End If
                Text = Text & Localization.ResourceVault.ReadEmbeddedString(18618)
            End If
        End If

        ' Text is set on every path through the Days test above, because each branch assigns it
        ' before appending.
        Return Text

    End Function
End Class
