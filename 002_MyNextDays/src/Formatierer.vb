' Turns bound date values into localized appointment text for a data-bound view, and supplies a
' localized placeholder for a message that is not set. The language comes from the shared
' MainPage.Kultur value, and any value other than the four named ones falls back to Dutch.
' DateFormatter works in two passes that share MainPage.AppStartTermin: a conversion whose
' parameter contains "elapsed" stores its date there as the start point, and each later conversion
' with another non-empty parameter measures its date against that start and, once the clock has
' passed the start, against the current time. The "elapsed" conversion must therefore run before
' the others for their spans to make sense.
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' The binding parameter picks the mode: an empty one returns the value as text, one containing
''' "elapsed" records and prints the start point, and any other text prints the appointment measured
''' from that start.
''' </summary>
Public Class DateFormatter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim MessageText As String = TryCast(parameter, String)
        ' CDate runs before any mode check, so even the plain-text path needs a value that
        ' converts to a date; CDate throws on a value it cannot convert.
        Dim termin As DateTime = CDate(value)
        Dim myResult As String = Nothing

        ' The binding's culture argument is replaced by one that matches the app's language
        ' setting, so in the custom formats below the "/" becomes that culture's date separator
        ' and the digits follow its conventions.
        Select Case MainPage.Kultur
            Case "Deutsch"
                culture = New CultureInfo("de")
            Case "English"
                culture = New CultureInfo("en")
            Case "Français"
                culture = New CultureInfo("fr")
            Case "Español"
                culture = New CultureInfo("es")
            Case Else
                culture = New CultureInfo("nl")
        End Select

        ' Only the unit and suffix labels feed the output: archT is the singular day unit,
        ' archTage the plural, archStunde and archStunden the singular and plural hour units, and
        ' restText the "left" suffix.
        Dim totalMinutes As String = "Gesamt Minuten"
        Dim totalHours As String = "Gesamt Stunden"
        Dim totalDays As String = "Gesamt Tage"
        Dim archT As String = "T"
        Dim archTage As String = "T"
        Dim archStunden As String = "h"
        Dim archStunde As String = "h"
        Dim archMinuten As String = "min"
        Dim restMinuten As String = "Restminuten"
        Dim restStunden As String = "Reststunden"
        Dim restTage As String = "Resttage"
        Dim restText As String = " übrig"
        Dim archTageLang As String = "Tage"


        ' Each branch sets the labels for one language; Case Else is Dutch, matching the "nl"
        ' culture chosen above for any unrecognized setting.
        Select Case MainPage.Kultur
            Case "Deutsch"
                totalMinutes = "Gesamt Min."
                totalHours = "Gesamt Std."
                totalDays = "Gesamt Tage."
                archT = "T"
                archTage = "Tg."
                archStunden = "Std."
                archStunde = "Std."
                restMinuten = "Rest Min."
                restStunden = "Rest Std."
                restTage = "Rest Tage"
                archMinuten = "min"
                restText = " übrig"
                archTageLang = "Tage"
            Case "English"
                totalMinutes = "Total Minuten"
                totalHours = "Total Hours"
                totalDays = "tot. days"
                archT = "d"
                archTage = "d"
                archStunden = "h"
                archStunde = "h"
                archMinuten = "min"
                restMinuten = "min. left"
                restText = " left"
                archTageLang = "days"
            Case "Français"
                totalMinutes = "Total Minutes"
                totalHours = "Total Heures"
                totalDays = "Total jour."
                archT = "j"
                archTage = "j"
                archStunden = "h"
                archStunde = "h"
                archMinuten = "min"
                restMinuten = "min. restantes"
                restText = " restant"
                archTageLang = "jours"
            Case "Español"
                totalMinutes = "Total Minutos"
                totalHours = "Total horas"
                totalDays = "tot. días"
                archT = "d"
                archTage = "d"
                archStunden = "h"
                archStunde = "h"
                archMinuten = "min"
                restMinuten = "min. restantes"
                restText = " restante"
                archTageLang = "días"
            Case Else
                totalMinutes = "Tot. Minuten"
                totalHours = "Tot. Uren"
                totalDays = "Tot. Dagen"
                archT = "T"
                archTage = "T"
                archStunden = "h"
                archStunde = "h"
                archMinuten = "min"
                restMinuten = "min. resterend"
                restText = " resterend"
                archTageLang = "Dagen"
        End Select

        ' TryCast yields Nothing for a parameter that is not a string, so a missing, empty or
        ' non-string parameter all take the plain ToString path at the end.
        If String.IsNullOrEmpty(MessageText) = False Then
            Dim aktuell As DateTime
            Dim dauer As Boolean
            Dim tdauer As TimeSpan
            Dim restDauer As TimeSpan
            ' A substring test, so any parameter that contains "elapsed" selects the start-point
            ' mode.
            If MessageText.Contains("elapsed") Then
                ' Shared state read by every later conversion in this class; a new "elapsed"
                ' conversion moves the start point for all of them.
                MainPage.AppStartTermin = termin
                If termin.Hour > 0 Then
                    MessageText = "elapsed"
                Else
                    MessageText = "elapsed day"
                End If
                myResult = termin.ToString("dd/MM/yyyy", culture)
                ' A start at exactly midnight counts as date-only, so 14:05 prints "dd/MM/yyyy
                ' 14:05" while 00:00 prints the date alone.
                If MainPage.AppStartTermin.Hour > 0 Or MainPage.AppStartTermin.Minute > 0 Then
                    myResult = myResult & " " & termin.ToString("H:mm", culture)
                End If
                Return myResult
            Else
                aktuell = termin
                ' Negative when the appointment lies before the start point.
                tdauer = termin - MainPage.AppStartTermin
                ' TimeSpan.Days truncates toward zero, so any gap under 24 hours in either
                ' direction lands here, for example both +5h and -5h.
                If tdauer.Days = 0 Then
                    ' Only the day of the month is compared; a different day within 24 hours is
                    ' treated as the next day and gets the "tom." prefix.
                    If MainPage.AppStartTermin.Day = termin.Day Then
                        MessageText = "today"
                        myResult = MainPage.AppStartTermin.ToString("dd/MM/yyyy", culture)
                        myResult = myResult & " at " & aktuell.ToString("H:mm", culture)
                    Else
                        myResult = "tom. " & termin.ToString("dd/MM/yyyy", culture)
                        If MainPage.AppStartTermin.Hour > 0 Or MainPage.AppStartTermin.Minute > 0 Then
                            myResult = myResult & " at " & aktuell.ToString("H:mm", culture)
                        End If
                    End If
                    dauer = False
                    ' The countdown bracket is built only after the clock has passed the start
                    ' point; before that the result stays the plain date text.
                    If DateTime.Compare(DateTime.Now, MainPage.AppStartTermin) > 0 Then
                        restDauer = aktuell - DateTime.Now
                        myResult = myResult & " ("
                        ' dauer records a zero-hour span so that the minutes are written without a
                        ' leading space, for example a span of 0:40 gives "(40min".
                        Select Case tdauer.Hours
                            Case 0
                                dauer = True
                            Case 1
                                myResult = myResult & tdauer.Hours.ToString & archStunde
                            Case Is > 1
                                myResult = myResult & tdauer.Hours.ToString & archStunden
                        End Select
                        Select Case tdauer.Minutes
                            Case Is = 0
                            Case Is > 0
                                If dauer = True Then
                                    myResult = myResult & tdauer.Minutes.ToString & archMinuten
                                Else
                                    myResult = myResult & " " & tdauer.Minutes.ToString & archMinuten
                                End If
                        End Select
                        ' In English, a span of 1:30 with 0:45 left gives "(1h 30min 45min left)".
                        ' Once less than a minute is left, the bracket closes right after the span.
                        If restDauer.TotalMinutes >= 1 Then
                            myResult = myResult & " "
                        Else
                            myResult = myResult & ")"
                        End If
                        ' Once the appointment has passed, restDauer is negative, so neither
                        ' branch adds anything and the ")" written just above closes the text.
                        If restDauer.Hours <= 0 Then
                            If restDauer.Minutes > 0 Then
                                myResult = myResult & restDauer.Minutes.ToString & archMinuten & restText & ")"
                            End If
                        Else
                            myResult = myResult & " " & restDauer.Hours.ToString
                            If restDauer.Hours = 1 Then
                                myResult = myResult & archStunde
                            Else
                                myResult = myResult & archStunden
                            End If
                            ' With whole hours and no minutes remaining, the suffix follows the
                            ' hour unit directly, for example "2h left)" in English.
                            If restDauer.Minutes > 0 Then
                                myResult = myResult & " " & restDauer.Minutes.ToString & archMinuten & restText & ")"
                            Else
                                myResult = myResult & restText & ")"
                            End If
                        End If
                    End If
                Else
                    ' Reached for gaps of one day or more in either direction.
                    MessageText = "in"
                    ' The date text depends on both times: a start with a time shows date and
                    ' time; a date-only start shows the date for an appointment with a time; and
                    ' with both at midnight the previous day is shown, so 10/03 00:00 prints as
                    ' 09/03.
                    If MainPage.AppStartTermin.Hour > 0 Or MainPage.AppStartTermin.Minute > 0 Then
                        myResult = "appointment: " & aktuell.ToString("dd/MM/yyyy", culture) & " at " & aktuell.ToString("H:mm", culture)
                    ElseIf aktuell.Hour > 0 Or aktuell.Minute > 0 Then
                        myResult = "appointment: " & aktuell.ToString("dd/MM/yyyy", culture)
                    Else
                        myResult = "appointment: " & aktuell.AddDays(-1).ToString("dd/MM/yyyy", culture)
                    End If
                    ' A gap of exactly one day shows the appointment text and its one day, with
                    ' no countdown.
                    If tdauer.Days = 1 And tdauer.Hours = 0 And tdauer.Minutes = 0 Then
                        ' For example "appointment: 09/03/2024: 1d" in English.
                        myResult = myResult & ": " & tdauer.Days.ToString & archT
                    Else
                        If DateTime.Compare(DateTime.Now, MainPage.AppStartTermin) > 0 Then
                            restDauer = aktuell - DateTime.Now
                            myResult = myResult & " ("
                            ' Span part of the bracket; negative components match no case, so an
                            ' appointment a day or more before the start shows only the remaining
                            ' part.
                            Select Case tdauer.Days
                                Case 0
                                Case 1
                                    myResult = myResult & tdauer.Days.ToString & archT
                                Case Is > 1
                                    myResult = myResult & tdauer.Days.ToString & archTage
                            End Select
                            Select Case tdauer.Hours
                                Case 0
                                Case 1
                                    myResult = myResult & " " & tdauer.Hours.ToString & archStunde
                                Case Is > 1
                                    myResult = myResult & " " & tdauer.Hours.ToString & archStunden
                            End Select
                            Select Case tdauer.Minutes
                                Case Is = 0
                                Case Is > 0
                                    myResult = myResult & " " & tdauer.Minutes.ToString & archMinuten
                            End Select
                            ' The separator " - " is used only from here on, between the total
                            ' span and the remaining time. Once less than a minute is left, or the
                            ' date has passed, the bracket closes right after the span.
                            Select Case restDauer.Days
                                ' Within the last day, the hour path always writes the minutes,
                                ' even when zero, for example " - 2h 0min left)".
                                Case Is <= 0
                                    If restDauer.Hours <= 0 Then
                                        If restDauer.Minutes > 0 Then
                                            myResult = myResult & " - " & restDauer.Minutes.ToString & archMinuten & restText & ")"
                                        Else
                                            myResult = myResult & ")"
                                        End If
                                    Else
                                        myResult = myResult & " - " & restDauer.Hours.ToString
                                        If restDauer.Hours = 1 Then
                                            myResult = myResult & archStunde
                                        Else
                                            myResult = myResult & archStunden
                                        End If
                                        myResult = myResult & " " & restDauer.Minutes.ToString & archMinuten & restText & ")"
                                    End If
                                Case Is > 0
                                    ' Traced in English: a span of 2 days 3:00 with 1 day 5:10
                                    ' remaining gives "(2d 3h - 1d 5h 10min left)", the zero span
                                    ' minutes being skipped.
                                    Select Case restDauer.Days
                                        Case 1
                                            myResult = myResult & " - " & restDauer.Days.ToString & archT
                                        Case Is > 1
                                            myResult = myResult & " - " & restDauer.Days.ToString & archTage
                                    End Select
                                    Select Case restDauer.Hours
                                        Case 0
                                        Case 1
                                            myResult = myResult & " " & restDauer.Hours.ToString & archStunde
                                        Case Is > 1
                                            myResult = myResult & " " & restDauer.Hours.ToString & archStunden
                                    End Select
                                    Select Case restDauer.Minutes
                                        Case Is = 0
                                        Case Is > 0
                                            myResult = myResult & " " & restDauer.Minutes.ToString & archMinuten
                                    End Select
                                    ' The suffix and closing bracket are added once after days,
                                    ' hours and minutes, whichever of them were written.
                                    myResult = myResult & restText & ")"
                            End Select
                        Else
                            ' Before the start point there is a static span with no bracket. A
                            ' value of 0 or 1 takes the singular unit, so 3 days and 20 minutes
                            ' shows ": 3d 0h 20min".
                            If tdauer.Hours > 0 Or tdauer.Minutes > 0 Then
                                myResult = myResult & ": " & tdauer.Days.ToString 'Tage
                                Select Case tdauer.Days
                                    Case Is > 1
                                        myResult = myResult & archTage
                                    Case Else
                                        myResult = myResult & archT
                                End Select
                                myResult = myResult & " " & tdauer.Hours.ToString ' Stunden
                                Select Case tdauer.Hours
                                    Case Is > 1
                                        ' The hour unit carries a trailing space so that the
                                        ' minutes attach directly; when the minutes are zero the
                                        ' text ends on that space.
                                        myResult = myResult & archStunden & " "
                                    Case Else
                                        myResult = myResult & archStunde & " "
                                End Select
                                If tdauer.Minutes > 0 Then
                                    myResult = myResult & tdauer.Minutes.ToString & archMinuten
                                End If
                            Else
                                ' Whole-day spans, for example 3 days at 0:00 give ": 3d " in
                                ' English, ending on a space.
                                myResult = myResult & ": " & tdauer.Days.ToString 'Tage
                                Select Case tdauer.Days
                                    Case Is > 1
                                        myResult = myResult & archTage
                                    Case Else
                                        myResult = myResult & archT
                                End Select
                                myResult = myResult & " "
                            End If
                        End If
                    End If
                End If
                Return myResult
            End If
        Else
            ' The value is returned as its own ToString text, not localized or formatted.
            Return value.ToString
        End If
    End Function

    ''' <summary>
    ''' The converter only works toward the view; converting back throws, so the binding must be
    ''' one-way.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Supplies a localized "add message" prompt in place of a message value that is Nothing, and
''' passes any other value through unchanged.
''' </summary>
Public Class StringFormatter
    Implements IValueConverter

    ''' <summary>
    ''' Public and rewritten on every Convert call, so it holds the prompt text for the language
    ''' most recently in effect.
    ''' </summary>
    Public privStr As String
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Same language switch as DateFormatter, with Dutch as the fallback for any unrecognized
        ' setting.
        Select Case MainPage.Kultur
            Case "Deutsch"
                privStr = "Nachricht hinzufügen"
            Case "English"
                privStr = "Add message"
            Case "Français"
                privStr = "Ajouter un message"
            Case "Español"
                privStr = "Añadir mensaje"
            Case Else
                privStr = "Bericht toevoegen"
        End Select

        ' Only Nothing is replaced; an empty string is not Nothing and passes through as an empty
        ' value.
        If value Is Nothing Then
            Return privStr
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' One-way only: converting back throws.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
