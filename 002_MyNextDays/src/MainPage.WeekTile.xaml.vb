' Draws a 173×173 week tile image that shows which parts of each day are busy, and returns an
' isolated-storage URI to the saved JPEG. A header row holds the seven dates, with today's date in
' the contrast colour. Seven outlined day columns follow, and each timed appointment from myList
' is drawn as a filled bar inside its day's column. GetWeekStart supplies the Monday that anchors
' both the header dates and the appointment positions. Drawing relies on page state set elsewhere:
' the display hours, the colours, the account lists and the appointments.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports Microsoft.Phone.Tasks
Imports Microsoft.Phone.Controls
Imports System.Windows.Media.Animation
Imports System.Globalization
Imports System.Windows.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Phone.UserData
Imports System.IO
Imports System.IO.IsolatedStorage

Partial Public Class MainPage
    Inherits PhoneApplicationPage


    Private Function RenderTileImage(DisplayedWeek As String) As String
        ' The full-size background is rendered first, so every later element is drawn on top of
        ' it.
        Dim HintReihe As Rectangle = New Rectangle With {.Width = 173, .Height = 173, .Fill = TileColor}
        Dim appColor, transparent As SolidColorBrush
        Dim geraeteGroesse As String

        ' Length of the visible day window in hours. Bar positions are fractions of this, so an 8
        ' to 20 window gives 12.
        Dim Display As Integer = CInt(DisplayEnde - DisplayStart)
        Dim i, j, k As Integer
        appColor = Nothing
        Dim YfacF As Double = 3

        Dim tag, Jahr, Monat As Integer
        Dim IsoWeek As Integer = PivotWeek.GetIsoWeek(PivotWeek.FirstDayOfWeek(DateTime.Today))
        geraeteGroesse = "WXGA" & IsoWeek.ToString.Substring(4, 2)

        Dim RectHeight As Double

        Dim DateString As String
        Dim MonatsAnfang, Start As Date
        Dim HeuteDatum As Date

        Dim kopferg() As Integer = {20, 20, 20, 20, 20, 20, 20, 20}
        Dim ergebnis() As Integer = {1, 1, 1, 1, 1, 1, 1}

        Dim yfacTable As Double = 142
        HeuteDatum = Date.Today
        Monat = HeuteDatum.Month
        ' Start des Kalenders bestimmen ==> Anfang der Woche         
        MonatsAnfang = "1." & HeuteDatum.Month & "." & HeuteDatum.Year & Global.Localization.ResourceVault.ReadEmbeddedString(17830)
        ' Monday becomes 1 and Sunday becomes 7 once the next line moves Sunday from 0 to 7.
        Dim WDay As Integer = MonatsAnfang.DayOfWeek
        If WDay = 0 Then WDay = 7
        Dim TageJeMonat() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        If Date.IsLeapYear(HeuteDatum.Year) Then TageJeMonat(2) = 29
        ' Header dates start on the Monday of the week whose appointments are drawn below.
        Dim Kalenderanfang = GetWeekStart()
        Dim numberOfRows As Integer
        ' A month starting on Saturday (WDay 6) with 31 days gives 37, which is more than 35, so 7
        ' rows are used. RectHeight is then 173/7.2 ≈ 24.0 instead of 173/6.2 ≈ 27.9, and this
        ' moves the header and the column tops.
        If WDay + TageJeMonat(HeuteDatum.Month) > 35 Then
            numberOfRows = 7
        Else
            numberOfRows = 6
        End If
        Dim wb As New WriteableBitmap(173, 173)
        wb.Render(HintReihe, New TranslateTransform())

        'Raster erstellen
        Dim xmf, ymf As Double
        Dim y1, y2, y4 As Double

        ' This is 173/7, the tile width split into seven equal header slots.
        y4 = 24.714285714285715
        RectHeight = 173 / (numberOfRows + 0.2)

        ' Datumstitel der Kopfzeile eintragen
        For i = 1 To 7
            Dim gunicodeDay As New TextBlock
            With gunicodeDay
                .Text = Kalenderanfang.AddDays(i - 1).ToString("ddd dd'.'MM'.'", CultureInfo.CurrentCulture) ' Wochentagsnamen eintragen
                .Foreground = colorTileForeground
                .TextAlignment = TextAlignment.Center
                ' Wenn heutiger Tag, dann die Farbe ändern
                If i = Weekday(HeuteDatum, Microsoft.VisualBasic.FirstDayOfWeek.Monday) Then
                    .Foreground = colorTileContrast
                End If

                y2 = RectHeight * 0.3
                y1 = (i - 1) * y4 + (0.2 * y4)
                Dim translateTransform6 As TranslateTransform = New TranslateTransform()
                translateTransform6.X = y1
                translateTransform6.Y = y2
                wb.Render(gunicodeDay, translateTransform6)
            End With
        Next

        ' Linien erstellen
        Dim RectWith1 As Double = 22


        For i = 1 To 7
            Dim Dline As New Rectangle With {.Height = yfacTable, .Width = RectWith1}
            If i = Weekday(HeuteDatum, Microsoft.VisualBasic.FirstDayOfWeek.Monday) Then
                Dline.Stroke = colorTileContrast
            Else
                Dline.Stroke = colorTileForeground
            End If
            y2 = RectHeight
            ' Columns are 22 wide with a 2-pixel gap and start at x = 3, so they begin at 3, 27, …
            ' 147, and the last one ends at 169.
            y1 = YfacF + (i - 1) * (RectWith1 + 2)
            Dim translateTransform6 As TranslateTransform = New TranslateTransform()
            translateTransform6.X = y1
            translateTransform6.Y = y2
            wb.Render(Dline, translateTransform6)
            Dline = Nothing
        Next
        ' Code Terminplaner Translate
        Dim differenz As Double

        Start = GetWeekStart()
        xmf = Start.ToOADate
        ymf = xmf + 7

        Dim TagesZeit(7) As Double
        Dim TagesArray(7) As Double
        j = 1
        ' Each entry is the visible window's start on one day of the week as an OLE date, where
        ' one day equals 1.0. Index 0 holds the bare week start.
        TagesArray(1) = (Start.AddHours(DisplayStart)).ToOADate
        TagesZeit(1) = (Start.AddHours(DisplayStart)).ToOADate


        For i = 2 To DisplayDaysPerWeek
            TagesArray(i) = TagesArray(i - 1) + 1
            TagesZeit(i) = TagesZeit(i - 1) + 1
        Next

        Dim TidyArray() As Integer = {0, 0, 0, 0, 0, 0, 0}
        TagesArray(0) = xmf
        Dim End1, Start1, Dauer As Double
        For Each termin As Appointment In myList
            Start1 = termin.StartTime.ToOADate
            End1 = termin.EndTime.ToOADate

            ' An appointment that began before the week and runs into it is clipped to the week
            ' start.
            If End1 > xmf And Start1 < xmf Then Start1 = xmf

            Dauer = End1 - Start1

            ' The loop stops at the first appointment starting at or after the week end, so any
            ' later entries in myList are not examined.
            If Start1 >= ymf Then Exit For
            If End1 < xmf Then Continue For
            Dim isAllday As Boolean = False

            ' All-day events, spans reaching past the day after the start date, and exactly
            ' 24-hour items starting at midnight count as all-day. These are not drawn.
            If termin.IsAllDayEvent Or ((termin.StartTime < termin.EndTime.Date) And termin.EndTime > termin.StartTime.Date.AddDays(2)) Or (Dauer = 1 And termin.StartTime.TimeOfDay.TotalMinutes = 0) Then
                isAllday = True
            Else
                isAllday = False
            End If

            If isAllday = False Then
                ' The unclipped start is used here, so the day index comes from the real start
                ' time. A start half a day before the week gives floor(-0.5)+1 = 0, which the next
                ' check turns into 1.
                differenz = termin.StartTime.ToOADate - xmf

                If AccountsFarbe = True Then
                    appColor = colorWeekStandard
                    For i = 1 To numAccounts
                        ' AccountName and AccountColor are read from index 1. appColor is reset
                        ' above, so with no match it is the standard week colour.
                        If Not termin.Account.Name <> AccountName(i) Then
                            appColor = AccountColor(i)
                            Exit For
                        End If
                    Next
                End If

                j = Math.Floor(differenz) + 1
                If j = 0 Then j = 1
                ' Appointments ending before that day's visible window opens are skipped.
                If End1 >= TagesArray(j) Then
                    Dim Start5, Ende3 As Double
                    Start5 = (Start1 - TagesArray(j))
                    Ende3 = (End1 - TagesArray(j))

                    ' Offsets are converted to fractions of the visible window. With the window at
                    ' 8 to 20, a 10:00–11:30 appointment gives Start5 = 2/12 ≈ 0.167 and Ende3 =
                    ' 3.5/12 ≈ 0.292.
                    Start5 = (Start5 * 24) / Display
                    Ende3 = (Ende3 * 24) / Display

                    ' Only appointments that overlap the window are drawn, clamped to its top and
                    ' bottom edges.
                    If Ende3 > 0 And Start5 < 1 Then
                        If Start5 < 0 Then Start5 = 0
                        If Ende3 > 1 Then Ende3 = 1

                        Dauer = Ende3 - Start5

                        Dim value As Integer = 24
                        Dim Dline As New Rectangle

                        With Dline
                            ' Continuing the example, the bar is 0.125 × 142 ≈ 17.8 pixels tall.
                            .Height = Dauer * yfacTable
                            ' Bars are 20 wide, and the +1 offset below places each one inside its
                            ' 22-wide outline.
                            .Width = kopferg(j)

                            If AccountsFarbe = False Then
                                .Stroke = Application.Current.Resources("TerminLinesB")
                            Else
                                .Stroke = appColor
                            End If

                            .StrokeThickness = 1
                            ' With account colours off, the fill is the theme-dependent appColor
                            ' only when frame fill is off and curTheme is set; otherwise it is
                            ' white.
                            If AccountsFarbe = False Then
                                If AppRahmenFill = True Then
                                    .Fill = White
                                ElseIf curTheme = True Then
                                    .Fill = appColor
                                Else
                                    .Fill = White
                                End If
                            Else
                                If AppRahmenFill = True Then
                                    .Fill = appColor
                                ElseIf curTheme = True Then
                                    .Fill = appColor
                                Else
                                    .Fill = White
                                End If
                            End If
                        End With

                        ' In the example, the bar top sits 142 × 0.167 ≈ 23.7 pixels below the
                        ' column top.
                        y2 = RectHeight + yfacTable * Start5
                        y1 = YfacF + 1 + (j - 1) * (RectWith1 + 2)
                        Dim translate As TranslateTransform = New TranslateTransform()
                        translate.X = y1
                        translate.Y = y2
                        wb.Render(Dline, translate)

                    End If
                End If

            End If
        Next

        wb.Invalidate()

        ' Hier alles speichern

        Dim Kopf As String = "shared/shellcontent/"

        Dim imgFilename As String
        ' The image goes under shared/shellcontent/, the isolated-storage folder that live tile
        ' images are read from. The week string makes each displayed week's file name distinct.
        imgFilename = Kopf & Global.Localization.ResourceVault.ReadEmbeddedString(17932) & DisplayedWeek & "_WXGA.jpg"


        Try
            Using myIsolatedStorage As IsolatedStorageFile = _
                IsolatedStorageFile.GetUserStoreForApplication
                ' Try to create a directory IF that directory Is Not present already.
                If Not myIsolatedStorage.DirectoryExists(Kopf) Then
                    myIsolatedStorage.CreateDirectory(Kopf)
                End If
                ' The use of "Using" is important with isolated storage as it disposes of the storage
                ' properly.
                Using fileStream As IsolatedStorageFileStream = myIsolatedStorage.OpenFile(imgFilename, FileMode.Create)
                    ' The JPEG is saved at the tile's full 173×173 size with quality 100.
                    wb.SaveJpeg(fileStream, 173, 173, 0, 100)

                    fileStream.Close()
                End Using
            End Using
        Catch
        End Try

        Return "isostore:/" & imgFilename

    End Function

    ''' <summary>
    ''' Returns the Monday of Heute's week. Sunday (DayOfWeek 0) goes back six days, and any other
    ''' day goes back DayOfWeek − 1 days, so a Wednesday moves back 2.
    ''' </summary>
    Private Function GetWeekStart() As Date
        Dim TableStart As Date

        If Heute.DayOfWeek = 0 Then
            TableStart = Heute.AddDays(-6)
        Else
            TableStart = Heute.AddDays(-Heute.DayOfWeek + 1)
        End If
        Return TableStart
    End Function

End Class
