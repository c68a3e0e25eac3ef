' Shows a multi-week calendar grid of appointments. The constructor localizes the application bar
' and calls Gridaufbau, which rebuilds the day rows under a fixed header row, fills one StackPanel
' per day with a day label and a ListBox of the appointments from MainPage.myList, and labels the
' months shown. Paging buttons move curWeek by the number of grid rows times seven days, store it
' in MainPage.curDate and rebuild; returning from the date page rebuilds from MainPage.curDate.
' Zoom state lives in MainPage.portraitbreit and MainPage.landscapebreit, and AnzeigeOri, set by
' the orientation handler, picks which size set applies. Tapping an entry hands the appointment to
' MainPage.ListApp and opens the details page.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports System.Windows.Media
Imports System.Globalization
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell
Imports MyNextDays.MainPage

Partial Public Class Page4
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Gate for GestureListenerPinch; while it is False a pinch does nothing.
    ''' </summary>
    Private PinchAktiv As Boolean = False
    ''' <summary>
    ''' 0 for portrait and 1 for landscape. Only the orientation handler sets it, and Gridaufbau and
    ''' ZoomUmschalten read it, so until the first orientation event the portrait sizes are used.
    ''' </summary>
    Private AnzeigeOri As Integer
    ''' <summary>
    ''' Each size is a fixed total divided by a row or column count from MainPage and rounded by
    ''' CInt; the Kl values use the Normal counts and the Gr values the Hoch counts. For example, 5
    ''' normal portrait rows give CInt(628 / 5) = CInt(125.6) = 126. The results become GridLength
    ''' pixel values.
    ''' </summary>
    Private BestimmungGrzeilePortrait As Integer = CInt(628 / MainPage.NumZeilenPortraitMonatHoch)
    Private BestimmungKlspaltePortrait As Integer = CInt(468 / MainPage.NumSpaltenPortraitMonatNormal)
    Private BestimmungKlzeilePortrait As Integer = CInt(628 / MainPage.NumZeilenPortraitMonatNormal)
    Private BestimmungGrspaltePortrait As Integer = CInt(468 / MainPage.NumSpaltenPortraitMonatHoch)
    Private BestimmungKlspalteLandscape As Integer = CInt(720 / MainPage.NumSpaltenLandscapeMonatNormal)
    Private BestimmungGrspalteLandscape As Integer = CInt(720 / MainPage.NumSpaltenLandscapeMonatHoch)
    Private BestimmungKlzeileLandscape As Integer = CInt(378 / MainPage.NumZeilenLandscapeMonatNormal)
    Private BestimmungGrzeileLandscape As Integer = CInt(378 / MainPage.NumZeilenLandscapeMonatHoch)
    ''' <summary>
    ''' Moved forward or back by 7 * CurZeilenMonat days per page and copied to MainPage.curDate.
    ''' </summary>
    Private curWeek As DateTime 'Bezugsdatum der Anzeige
    ''' <summary>
    ''' Filled in Gridaufbau from PivotWeek.FirstDayOfWeek(curWeek); its day and month drive the
    ''' month captions and the month whose length ends the first day counter.
    ''' </summary>
    Private curSweek As DateTime 'Erster Tag der Woche
    ''' <summary>
    ''' Computed in Gridaufbau from curWeek's weekday. Grid cell j shows curSelect plus j days, and
    ''' the seven headers show curSelect through curSelect plus six.
    ''' </summary>
    Private curSelect As DateTime 'Montag der ersten angezeigten Woche
    Private ConFlur As Boolean = True
    ''' <summary>
    ''' Set only before the date page opens, so OnNavigatedTo rebuilds only when coming back from
    ''' there and not after, for example, the appointment details page.
    ''' </summary>
    Private innav As Boolean = False
    Public AppvonTag(,) As Date 'Feld für Appointment-Datum


    ''' <summary>
    ''' Runs the first build with curWeek set to today and the portrait row heights, since
    ''' AnzeigeOri starts at 0.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        Try
            curWeek = DateTime.Now.Date 'Aktueller Tag
        Catch
            curWeek = DateTime.Now.Date
        End Try

        ConFlur = True
        ' Lokalisierung der Anwendungsleiste:
        Dim btnNext As String = AppResources.Nächster
        Dim btnYes As String = AppResources.Speichern
        Dim miToday As String = AppResources.Zurücksetzen
        Dim miSettings As String = AppResources.MenüEinstellungen
        Dim miOpenT As String = AppResources.TerminAufrufen
        Dim btnPrev As String = AppResources.Vorheriger

        ' Every branch, Case Else included, overrides the five strings set above, so only miToday
        ' keeps its default AppResources value.
        Select Case MainPage.Kultur
            Case "ku-Latn-CU"
                btnNext = AppResources.Nächster_Avansar
                btnYes = AppResources.Speichern_Servar
                miSettings = AppResources.MenüEinstellungen_OpciónBoton
                miOpenT = AppResources.TerminAufrufen_TerminAwer
                btnPrev = AppResources.Vorheriger_Rétour
            Case "ku-Arab-IQ"
                btnNext = AppResources.Nächster_دواتر
                btnYes = AppResources.Speichern_پاشخەن
                miSettings = AppResources.MenüEinstellungen_هەڵبژاردەکان
                miOpenT = AppResources.TerminAufrufen_بانگکردنیڕووداو
                btnPrev = AppResources.Vorheriger_Ƥٻۼێ
            Case "ku-Cyrl-TR"
                btnNext = AppResources.Nächster_Кёлõкваñ
                btnYes = AppResources.Speichern_Дõрбезваñеқ
                miSettings = AppResources.MenüEinstellungen_Имконõ
                miOpenT = AppResources.TerminAufrufen_БɣÑоварèñ
                btnPrev = AppResources.Vorheriger_Мисоõ
            Case "ku-Latn-TR"
                btnNext = AppResources.Nächster_Biçêwariyê
                btnYes = AppResources.Speichern_Teyîdeke
                miSettings = AppResources.MenüEinstellungen_Sîstem
                miOpenT = AppResources.TerminAufrufen_TêkiliWergir
                btnPrev = AppResources.Vorheriger_Rêberî
            Case Else
                btnNext = AppResources.Nächster_NessaIH
                btnYes = AppResources.Speichern_Gorra
                miSettings = AppResources.MenüEinstellungen_Dewisyow
                miOpenT = AppResources.TerminAufrufen_GalwMdhyow
                btnPrev = AppResources.Vorheriger_RHaghtu
        End Select


        ' Requires the page's application bar to define at least two menu items already; the
        ' buttons below are created in code and appear in the order they are added.
        Dim itemSettings As ApplicationBarMenuItem = ApplicationBar.MenuItems(0)
        itemSettings.Text = miSettings
        Dim itemOpen As ApplicationBarMenuItem = ApplicationBar.MenuItems(1)
        itemOpen.Text = miOpenT
        'Button Zoom
        Dim todayButton As New ApplicationBarIconButton(New Uri("/Icons/today.png", UriKind.Relative))
        todayButton.Text = miToday
        ApplicationBar.Buttons.Add(todayButton)
        ' Zoom_Click takes no parameters; VB's relaxed delegate conversion lets it serve as a
        ' Click handler.
        AddHandler todayButton.Click, AddressOf Zoom_Click
        'Button Termindatum
        Dim saveButton As New ApplicationBarIconButton(New Uri("/Icons/check.png", UriKind.Relative))
        saveButton.Text = btnYes
        ApplicationBar.Buttons.Add(saveButton)
        AddHandler saveButton.Click, AddressOf TermindatumAendern_Click
        'Button vorwärts
        Dim nextButton As New ApplicationBarIconButton(New Uri("/Icons/next.png", UriKind.Relative))
        nextButton.Text = btnNext
        ApplicationBar.Buttons.Add(nextButton)
        AddHandler nextButton.Click, AddressOf Weiter_Click
        'Button zurück
        Dim VorButton As New ApplicationBarIconButton(New Uri("/Icons/back.png", UriKind.Relative))
        VorButton.Text = btnPrev
        ApplicationBar.Buttons.Add(VorButton)
        AddHandler VorButton.Click, AddressOf Zurueck_Click
        ' Builds the rows at the normal heights; the zoom check below then reapplies the enlarged
        ' sizes if they were active.
        Gridaufbau()

        MainPage.ErsterAufruf = False
        ' ZoomUmschalten toggles based on the flag of the current orientation, so both flags are
        ' cleared first. The toggle then switches to the enlarged sizes and sets only the current
        ' orientation's flag back to True.
        If (MainPage.landscapebreit = True Or MainPage.portraitbreit = True) Then
            MainPage.landscapebreit = False
            MainPage.portraitbreit = False
            Zoom_Click()
        End If

    End Sub

    ''' <summary>
    ''' On return from the date page the cells are cleared and rebuilt from MainPage.curDate; on any
    ''' other arrival the existing grid is kept.
    ''' </summary>
    Protected Overrides Sub OnNavigatedTo(ByVal e As NavigationEventArgs)
        MyBase.OnNavigatedTo(e)
        If innav = True Then  '----------------------------------------------Nur wenn vorher nicht Terminanzeige
            ' Clear also removes the seven named header TextBlocks, so they are added back to row
            ' 0, columns 0 to 6, before Gridaufbau adds the day cells.
            ContentPanel.Children.Clear()

            TextBlock1.Text = curSelect.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock1)
            Grid.SetColumn(TextBlock1, 0)

            TextBlock2.Text = curSelect.AddDays(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock2)
            Grid.SetColumn(TextBlock2, 1)

            TextBlock3.Text = curSelect.AddDays(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock3)
            Grid.SetColumn(TextBlock3, 2)
            TextBlock4.Text = curSelect.AddDays(3).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock4)
            Grid.SetColumn(TextBlock4, 3)
            TextBlock5.Text = curSelect.AddDays(4).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock5)
            Grid.SetColumn(TextBlock5, 4)
            TextBlock6.Text = curSelect.AddDays(5).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock6)
            Grid.SetColumn(TextBlock6, 5)
            TextBlock7.Text = curSelect.AddDays(6).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
            ContentPanel.Children.Add(TextBlock7)
            Grid.SetColumn(TextBlock7, 6)
            ' Read before Gridaufbau, which derives curSelect and the month captions from curWeek.
            curWeek = MainPage.curDate

            ConFlur = False
            Gridaufbau()
            If (MainPage.landscapebreit = True Or MainPage.portraitbreit = True) Then
                MainPage.landscapebreit = False
                MainPage.portraitbreit = False
                Zoom_Click()
            End If

        End If
        ' Reset on every arrival so that a later return from another page does not rebuild.
        innav = False

    End Sub
    ''' <summary>
    ''' Rebuilds the rows and day cells but only adds children, so on repeated calls the caller must
    ''' first clear the old cells and re-add the header TextBlocks. Row 0 is kept for the headers
    ''' and the day cells go into rows 1 to CurZeilenMonat.
    ''' </summary>
    Public Sub Gridaufbau()
        Dim i, ktag, tages, starty, j, wochentage, monate, monat, stage, umonat, jahr, wjahr, spalte As Integer
        Dim ti2 As TextBlock
        Dim List As ListBox
        Dim sp As System.Windows.Controls.StackPanel

        ' The upper bound is evaluated once, so this removes the last row Count - 1 times and
        ' leaves only row 0; with 6 rows it removes 5.
        For i = 1 To ContentPanel.RowDefinitions.Count - 1
            Dim list1 As Integer = ContentPanel.RowDefinitions.Count - 1
            ContentPanel.RowDefinitions.RemoveAt(list1)
        Next
        ' Rows always start at the normal height for the orientation; column widths are not
        ' touched here.
        If (AnzeigeOri = 0) Then ' Hochformat
            For i = 1 To MainPage.CurZeilenMonat

                Dim zeilendef As New RowDefinition()
                zeilendef.Height = New GridLength(BestimmungKlzeilePortrait)
                ContentPanel.RowDefinitions.Add(zeilendef)
            Next

        Else
            For i = 1 To MainPage.CurZeilenMonat

                Dim zeilendef As New RowDefinition()
                zeilendef.Height = New GridLength(BestimmungKlzeileLandscape)
                ContentPanel.RowDefinitions.Add(zeilendef)
            Next
        End If

        ' Both branches of the month check below assign ApplicationTitle.Text again, so this value
        ' is replaced before the method returns.
        Select Case MainPage.Kultur
            Case "ku-Latn-CU"
                ApplicationTitle.Text = AppResources.DateNaveNave_Nazard_Luâ
            Case "ku-Arab-IQ"
                ApplicationTitle.Text = AppResources.DateNaveNave_مردن_وكيل
            Case "ku-Cyrl-TR"
                ApplicationTitle.Text = AppResources.DateNaveNave_Омɣдãñ_Ʒàɣ
            Case "ku-Latn-TR"
                ApplicationTitle.Text = AppResources.DateNaveNave_Mirinilan_Çito
            Case Else
                ApplicationTitle.Text = "delete"

        End Select

        'Berechnung erster Tag aktuelle Woche

        curSweek = PivotWeek.FirstDayOfWeek(curWeek)

        ' DayOfWeek counts Sunday as 0. Mapping it to 7 makes Monday 1 through Sunday 7, so
        ' AddDays(-wochentage + 1) lands on the Monday on or before curWeek. For example, a
        ' Wednesday gives 3 and moves back 2 days, and a Sunday gives 7 and moves back 6.
        wochentage = curWeek.DayOfWeek

        If wochentage = 0 Then wochentage = 7
        If wochentage > 0 Then
            curSelect = curWeek.AddDays(-wochentage + 1)
        End If
        ' The branch only chooses whether the first caption formats curSweek or MainPage.curDate;
        ' both show the following month as the title.
        If MainPage.curDate.Month <> curSelect.Month Then
            txtMonat0.Text = curSweek.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curSweek.Year.ToString().Trim
            txtMonat0.Foreground = DirectCast(Application.Current.Resources("SignatureBrush"), Brush)
            ApplicationTitle.Text = "" + curSweek.AddMonths(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curSweek.Year.ToString().Trim
            ApplicationTitle.Foreground = DirectCast(Application.Current.Resources("PhoneArrowBrush"), Brush)
            ' Counts the days from curSweek's day to the end of curDate's month, adds the days of
            ' the following month and compares the sum with the grid's cell count. For curDate in
            ' January 2024 with curSweek.Day = 1 the sum is 31 - 1 + 29 = 59. With 6 rows (42
            ' cells) the third caption is hidden; with 10 rows (70 cells) it is shown.
            If DateTime.DaysInMonth(MainPage.curDate.Year, MainPage.curDate.Month) - curSweek.Day + DateTime.DaysInMonth(MainPage.curDate.Year, MainPage.curDate.AddMonths(1).Month) > 7 * MainPage.CurZeilenMonat Then
                txtMonat2.Visibility = System.Windows.Visibility.Collapsed
            Else
                txtMonat2.Text = "" + curSweek.AddMonths(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curWeek.Year.ToString()
                txtMonat2.Visibility = System.Windows.Visibility.Visible
            End If
        Else
            txtMonat0.Text = MainPage.curDate.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curSweek.Year.ToString().Trim
            txtMonat0.Foreground = DirectCast(Application.Current.Resources("SignatureBrush"), Brush)
            ApplicationTitle.Text = "" + MainPage.curDate.AddMonths(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curSweek.Year.ToString().Trim

            ApplicationTitle.Foreground = DirectCast(Application.Current.Resources("PhoneArrowBrush"), Brush)

            If DateTime.DaysInMonth(MainPage.curDate.Year, MainPage.curDate.Month) - curSweek.Day + DateTime.DaysInMonth(MainPage.curDate.Year, MainPage.curDate.AddMonths(1).Month) > 7 * MainPage.CurZeilenMonat Then
                txtMonat2.Visibility = System.Windows.Visibility.Collapsed
            Else
                txtMonat2.Text = "" + curSweek.AddMonths(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture) + " " + curWeek.Year.ToString()
                txtMonat2.Visibility = System.Windows.Visibility.Visible
            End If
        End If

        ' Header texts for the seven columns, Monday first.
        TextBlock1.Text = curSelect.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock2.Text = curSelect.AddDays(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock3.Text = curSelect.AddDays(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock4.Text = curSelect.AddDays(3).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock5.Text = curSelect.AddDays(4).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock6.Text = curSelect.AddDays(5).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        TextBlock7.Text = curSelect.AddDays(6).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ' monate and monat are the months of curSweek and curWeek; umonat is the month after
        ' curWeek's, with 12 wrapping to 1.
        monate = curSweek.Month
        jahr = curSweek.Year

        monat = curWeek.Month
        wjahr = curWeek.Year

        'Monatsanfang bzw. Monatsende
        If monat < 12 Then
            umonat = monat + 1
        Else
            umonat = 1
        End If
        ' Running day counter, started one below curSelect's day because it is incremented before
        ' each cell is labelled.
        stage = curSelect.Day - 1

        tages = DateTime.DaysInMonth(curSelect.Year, curSelect.Month)


        starty = DateTime.DaysInMonth(curWeek.Year, curWeek.Month)

        ' Index 0 is a placeholder so that months 1 to 12 index directly; February is set to 29
        ' only when curWeek's year is a leap year.
        Dim monTage(12) As Integer ' Für Februar in Schaltjahren anpassen
        monTage(0) = 0
        monTage(1) = 31
        monTage(2) = 28
        monTage(3) = 31
        monTage(4) = 30
        monTage(5) = 31
        monTage(6) = 30
        monTage(7) = 31
        monTage(8) = 31
        monTage(9) = 30
        monTage(10) = 31
        monTage(11) = 30
        monTage(12) = 31
        If DateTime.IsLeapYear(wjahr) Then monTage(2) = 29

        ' ktag picks which month length ends the counter first: curWeek's month when curWeek is a
        ' Monday, otherwise curSweek's month.
        If wochentage = 1 Then
            ktag = monat

        Else
            ktag = monate
        End If

        ' j counts cells from 0 across all rows, so the cell at row i, column spalte shows
        ' curSelect plus (i - 1) * 7 + spalte - 1 days.
        j = -1
        For i = 1 To MainPage.CurZeilenMonat

            For spalte = 1 To 7

                j = j + 1

                sp = New System.Windows.Controls.StackPanel
                ti2 = New System.Windows.Controls.TextBlock
                List = New ListBox()
                ' When the counter reaches the month length it wraps to the next month, with 12
                ' going to 1, and restarts. For example, curSelect on 29 January with ktag 1
                ' starts stage at 28 and labels 29, 30 and 31; then 31 >= 31 switches ktag to 2
                ' and the fourth cell shows 1.
                If stage >= monTage(ktag) Then
                    If ktag < 12 Then
                        ktag = ktag + 1
                    Else
                        ktag = 1
                    End If

                    stage = 0

                End If
                stage = stage + 1
                ' The actual date of this cell. Appointments, colours and the month prefix use it,
                ' while the label number comes from the counter.
                Dim stages As DateTime = curSelect.AddDays(j)
                ti2.Text = stage.ToString
                If stages.Day = 1 Then
                    ti2.Text = stages.ToString("MMM", CultureInfo.CurrentCulture) & "," & ti2.Text
                End If

                ' Days in curWeek's month use the Monatstage resource brush; the next month's days
                ' keep the default colour.
                Select Case stages.Month
                    Case monat
                        ti2.Foreground = System.Windows.Application.Current.Resources("Monatstage")
                    Case umonat

                End Select

                ' Today's colour overrides the month colour.
                If stages.Date = MainPage.Heute Then
                    ti2.Foreground = MainPage.colormagenta
                End If

                ' The first cell always carries the month name, so the grid shows which month it
                ' starts in.
                If (i = 1 And spalte = 1) Then
                    ti2.Text = stages.ToString("MMM", CultureInfo.CurrentCulture) & "," & ti2.Text
                End If

                ' eine Zeile berechnen
                With sp
                    .Margin = New Thickness(6, 0, 6, 0)
                    .Children.Add(ti2)
                    .Children.Add(List)
                    AddHandler List.SelectionChanged, AddressOf ListBox_SelectionChanged
                    ' Rows count from 1 here, leaving row 0 to the headers.
                    .SetValue(Grid.RowProperty, i)
                    .SetValue(Grid.ColumnProperty, spalte - 1)
                    .VerticalAlignment = System.Windows.VerticalAlignment.Stretch 'Monatseinträge oben

                    'Einfüllen Daten
                    With List
                        .FontSize = MainPage.Monthfontsize

                        ' Stops at the first appointment that starts after this day, which relies
                        ' on MainPage.myList being ordered by start time; every cell scans the
                        ' list from the beginning.
                        For Each app As Microsoft.Phone.UserData.Appointment In MainPage.myList 'Alle die an diesem Tag beginnen

                            If app.StartTime.Date > stages.Date Then
                                Exit For
                            End If

                            Dim timeSincePassed As TimeSpan = stages - app.StartTime ' seit wann dauert er schon
                            Dim timeTillPassed As TimeSpan = app.EndTime - stages 'wie lange geht er noch
                            Dim timeTotalPassed As TimeSpan = app.EndTime - app.StartTime 'wie lange dauert er overall
                            ' An appointment is included when it starts on this day or when the
                            ' cell's date lies strictly between its start and end. For example, an
                            ' appointment from Monday 22:00 to Wednesday 10:00 appears on Tuesday
                            ' at 00:00 (2 h since start, 34 h left) but not on Thursday, where the
                            ' time left is negative.
                            If app.StartTime.Date = stages.Date Or (timeSincePassed.TotalMinutes > 0 And timeTillPassed.TotalMinutes > 0) Then
                                Try
                                    Dim listItem As New ListBoxItem
                                    Dim subjectBlock As New TextBlock
                                    Dim datstr As String
                                    Dim subjStr As String
                                    If app.IsAllDayEvent = True Then
                                        datstr = Nothing
                                        subjectBlock.Foreground = MainPage.colorWeekFullday
                                    Else
                                        ' Timed entries get an "HH:mm " prefix; all-day entries
                                        ' have none and use the full-day colour.
                                        datstr = app.StartTime.ToString("HH:mm") + " "
                                    End If

                                    If app.IsPrivate = True Then
                                        'Privat-Text festlegen
                                        subjStr = AppResources.Privat
                                    Else
                                        subjStr = app.Subject.ToString
                                    End If

                                    'Termin Fortsetzung
                                    If (timeSincePassed.TotalMinutes >= 0 And timeTillPassed.Days > 0) Or timeTotalPassed.TotalMinutes > timeTillPassed.TotalMinutes Then
                                        datstr = Nothing
                                        subjectBlock.Foreground = MainPage.colorWeekFortsetzung

                                    End If
                                    Try
                                        ' Each word-list entry found in the subject sets the
                                        ' colour, so a later match overrides both earlier matches
                                        ' and the colours chosen above. Any exception here keeps
                                        ' the colour chosen so far.
                                        For Each ci In MainPage.WortListe
                                            If subjStr.Contains(ci.Text) Then subjectBlock.Foreground = ci.Color
                                        Next
                                    Catch

                                    End Try
                                    With subjectBlock
                                        ' A Nothing datstr concatenates as an empty string, which
                                        ' leaves only the subject.
                                        .Text = datstr + subjStr
                                        .TextWrapping = TextWrapping.Wrap
                                    End With


                                    listItem.Content = subjectBlock
                                    ' ListBox_SelectionChanged reads the appointment back from
                                    ' Tag.
                                    listItem.Tag = app

                                    ' Appointments that have already ended are dimmed.
                                    If app.EndTime < DateTime.Now Then
                                        listItem.Opacity = 0.6
                                    End If
                                    .Items.Add(listItem)

                                Catch

                                End Try
                            End If

                        Next
                    End With
                End With


                ' Today's cell gets the grey background with zero outer margin so the highlight
                ' fills the cell, while the label and the list keep a 6-pixel left inset.
                If stages.Date = MainPage.Heute Then
                    sp.Background = MainPage.HellGrau
                    sp.Margin = New Thickness(0, 0, 0, 0)
                    ti2.Margin = New Thickness(6, 0, 0, 0)
                    List.Margin = New Thickness(6, 0, 0, 0)

                End If
                ContentPanel.Children.Add(sp)

            Next spalte
        Next i

    End Sub
    Private Sub ContentPanel_DoubleTap(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles ContentPanel.DoubleTap
        ZoomUmschalten(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Toggles between the normal and enlarged sizes of the current orientation and flips that
    ''' orientation's flag in MainPage; it also handles a hold on the panel. Every column changes,
    ''' but rows 30 pixels high or less keep their height.
    ''' </summary>
    Private Sub ZoomUmschalten(ByVal sender As Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles ContentPanel.Hold

        ' ------------------------------------------Breite
        If (AnzeigeOri = 0) Then 'Hochformat
            If MainPage.portraitbreit = False Then

                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungGrspaltePortrait)
                Next
                For Each Zeile In ContentPanel.RowDefinitions

                    If Zeile.Height.Value > 30 Then Zeile.Height = New GridLength(BestimmungGrzeilePortrait)
                Next

                MainPage.portraitbreit = True
            Else

                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungKlspaltePortrait)
                Next

                For Each Zeile In ContentPanel.RowDefinitions
                    If Zeile.Height.Value > 30 Then Zeile.Height = New GridLength(BestimmungKlzeilePortrait)
                Next
                MainPage.portraitbreit = False
            End If
        Else
            If MainPage.landscapebreit = False Then '-------------------------------------------------------------------

                'Spalten
                For Each Spalte In ContentPanel.ColumnDefinitions
                    Spalte.Width = New GridLength(BestimmungGrspalteLandscape)
                Next
                'Zeilen
                For Each Zeile In ContentPanel.RowDefinitions
                    If Zeile.Height.Value > 30 Then Zeile.Height = New GridLength(BestimmungGrzeileLandscape)
                Next

                MainPage.landscapebreit = True

            Else
                'Spalten
                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungKlspalteLandscape)
                Next
                'Zeilen
                For Each Zeile In ContentPanel.RowDefinitions
                    If Zeile.Height.Value > 30 Then Zeile.Height = New GridLength(BestimmungKlzeileLandscape)
                Next
                MainPage.landscapebreit = False 'Landscape klein


            End If

        End If

    End Sub
    ''' <summary>
    ''' Applies the stored zoom state of the new orientation without toggling it, and records the
    ''' orientation in AnzeigeOri for later builds and zoom toggles.
    ''' </summary>
    Private Sub PhoneApplicationPage_Orientation(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.OrientationChangedEventArgs) Handles Me.OrientationChanged
        Dim i As Integer
        ' PageOrientation is a flags enum, so masking with Portrait matches both portrait
        ' directions; everything else counts as landscape.
        If (CInt(e.Orientation) And CInt(PageOrientation.Portrait)) = PageOrientation.Portrait Then
            AnzeigeOri = 0

            If MainPage.portraitbreit = True Then
                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungGrspaltePortrait)

                Next

                ' Starts at index 1 so row 0 keeps its height, whatever the heights of the other
                ' rows.
                For i = 1 To ContentPanel.RowDefinitions.Count - 1
                    ContentPanel.RowDefinitions(i).Height = New GridLength(BestimmungGrzeilePortrait)
                Next
            Else
                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungKlspaltePortrait)

                Next

                For i = 1 To ContentPanel.RowDefinitions.Count - 1
                    ContentPanel.RowDefinitions(i).Height = New GridLength(BestimmungKlzeilePortrait)
                Next
            End If

        Else
            AnzeigeOri = 1
            If MainPage.landscapebreit = True Then
                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungGrspalteLandscape)

                Next

                For i = 1 To ContentPanel.RowDefinitions.Count - 1
                    ContentPanel.RowDefinitions(i).Height = New GridLength(BestimmungGrzeileLandscape)
                Next
            Else
                For Each Spalte In ContentPanel.ColumnDefinitions

                    Spalte.Width = New GridLength(BestimmungKlspalteLandscape)

                Next

                For i = 1 To ContentPanel.RowDefinitions.Count - 1
                    ContentPanel.RowDefinitions(i).Height = New GridLength(BestimmungKlzeileLandscape)
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Opens the details page for the tapped entry and clears the selection so the same entry can
    ''' be tapped again.
    ''' </summary>
    Private Sub ListBox_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        Dim _app As Microsoft.Phone.UserData.Appointment
        MainPage.mySelectedItemIndex = -1
        Dim source As ListBox = TryCast(sender, ListBox)
        Dim listItem As ListBoxItem
        ' Setting SelectedIndex to -1 below raises this event again with no selection; this check
        ' ends that second call.
        If source.SelectedItem Is Nothing Then
            Exit Sub

        End If
        listItem = CType(source.SelectedItem, ListBoxItem)
        _app = CType(listItem.Tag, Microsoft.Phone.UserData.Appointment)
        MainPage.ListApp = _app

        source.SelectedIndex = -1 'Hat was in sich, wird auf Null gesetzt, wenn zurück

        ' innav stays False, so coming back from the details page keeps the current grid.
        Me.NavigationService.Navigate(New Uri("/AppointmentDetails.xaml", UriKind.Relative))
    End Sub

    Private Sub ContentPanel_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ContentPanel.Loaded

    End Sub
    Public Sub GestureListenerFlick(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.FlickGestureEventArgs)
        ' Shrinks only the entry lists; the day numbers keep their size. The new size is kept in
        ' MainPage and used by the next build. The font size never drops below 4.
        MainPage.Monthfontsize = MainPage.Monthfontsize - 2
        If MainPage.Monthfontsize < 4 Then MainPage.Monthfontsize = 4
        ' The week and month views share one font size.
        MainPage.Weekfontsize = MainPage.Monthfontsize
        Try
            ' Day cells are the StackPanel children of ContentPanel, so the header TextBlocks are
            ' passed over. Any exception ends the walk and leaves the remaining lists at their old
            ' size.
            For Each items As Object In ContentPanel.Children
                If TypeOf items Is System.Windows.Controls.StackPanel Then
                    Dim cellPanel As New System.Windows.Controls.StackPanel
                    cellPanel = items
                    For Each child As Object In cellPanel.Children
                        If TypeOf child Is System.Windows.Controls.ListBox Then
                            Dim cellList As New System.Windows.Controls.ListBox
                            cellList = child
                            cellList.FontSize = MainPage.Monthfontsize
                        End If
                    Next
                End If

            Next

        Catch

        End Try

    End Sub
    Public Sub GestureListenerDragDelta(ByVal sender As Object, ByVal e As Microsoft.Phone.Controls.DragDeltaGestureEventArgs)

    End Sub


    ''' <summary>
    ''' Toggles the zoom only while PinchAktiv is True.
    ''' </summary>
    Public Sub GestureListenerPinch(ByVal sender As Object, ByVal e As PinchGestureEventArgs)
        If PinchAktiv = True Then
            ZoomUmschalten(Nothing, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Parameterless so that the constructor and the paging handlers can call it directly, as well
    ''' as through the button.
    ''' </summary>
    Public Sub Zoom_Click()
        ZoomUmschalten(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Shows the next page of weeks. In trial mode the request to open the purchase page does not
    ''' stop the rest of the method.
    ''' </summary>
    Private Sub Weiter_Click(ByVal sender As Object, ByVal e As EventArgs)
        If App.IsTrial = True Then
            Me.NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))
        End If

        ' Clearing drops both the old day cells and the header TextBlocks, so the headers are
        ' re-added before the rebuild.
        ContentPanel.Children.Clear()

        TextBlock1.Text = curSelect.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock1)
        Grid.SetColumn(TextBlock1, 0)

        TextBlock2.Text = curSelect.AddDays(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock2)
        Grid.SetColumn(TextBlock2, 1)
        TextBlock3.Text = curSelect.AddDays(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock3)
        Grid.SetColumn(TextBlock3, 2)
        TextBlock4.Text = curSelect.AddDays(3).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock4)
        Grid.SetColumn(TextBlock4, 3)
        TextBlock5.Text = curSelect.AddDays(4).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock5)
        Grid.SetColumn(TextBlock5, 4)
        TextBlock6.Text = curSelect.AddDays(5).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock6)
        Grid.SetColumn(TextBlock6, 5)
        TextBlock7.Text = curSelect.AddDays(6).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock7)
        Grid.SetColumn(TextBlock7, 6)

        Try

            ' Moves by one full grid so that the new first row follows the last row shown; with 5
            ' rows, for example, curWeek advances 35 days. If the date would leave the DateTime
            ' range, AddDays throws and the page falls back to today.
            curWeek = curWeek.AddDays(7 * MainPage.CurZeilenMonat)
        Catch
            curWeek = DateTime.Now.Date
        End Try
        ' Shared so that the month captions in Gridaufbau and other pages see the new date.
        MainPage.curDate = curWeek


        ConFlur = False
        Gridaufbau()
        ' Same zoom restore as in the constructor, since Gridaufbau resets the rows to the normal
        ' height.
        If (MainPage.landscapebreit = True Or MainPage.portraitbreit = True) Then
            MainPage.landscapebreit = False
            MainPage.portraitbreit = False
            Zoom_Click()
        End If
    End Sub

    ''' <summary>
    ''' Shows the previous page of weeks, mirroring Weiter_Click with the date moved back instead of
    ''' forward.
    ''' </summary>
    Private Sub Zurueck_Click(ByVal sender As Object, ByVal e As EventArgs)
        If App.IsTrial = True Then
            Me.NavigationService.Navigate(New Uri("/BuyPage.xaml", UriKind.Relative))
        End If
        ContentPanel.Children.Clear()
        TextBlock1.Text = curSelect.ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock1)
        Grid.SetColumn(TextBlock1, 0)

        TextBlock2.Text = curSelect.AddDays(1).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock2)
        Grid.SetColumn(TextBlock2, 1)
        TextBlock3.Text = curSelect.AddDays(2).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock3)
        Grid.SetColumn(TextBlock3, 2)
        TextBlock4.Text = curSelect.AddDays(3).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock4)
        Grid.SetColumn(TextBlock4, 3)
        TextBlock5.Text = curSelect.AddDays(4).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock5)
        Grid.SetColumn(TextBlock5, 4)
        TextBlock6.Text = curSelect.AddDays(5).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock6)
        Grid.SetColumn(TextBlock6, 5)
        TextBlock7.Text = curSelect.AddDays(6).ToString("ddd,d.M.yy", CultureInfo.CurrentCulture)
        ContentPanel.Children.Add(TextBlock7)
        Grid.SetColumn(TextBlock7, 6)
        Try

            ' With 5 rows, for example, curWeek moves back 35 days; a result outside the DateTime
            ' range falls back to today.
            curWeek = curWeek.AddDays(-7 * MainPage.CurZeilenMonat)
        Catch
            curWeek = DateTime.Now.Date
        End Try

        MainPage.curDate = curWeek


        ConFlur = False

        Gridaufbau()
        If (MainPage.landscapebreit = True Or MainPage.portraitbreit = True) Then
            MainPage.landscapebreit = False
            MainPage.portraitbreit = False
            Zoom_Click()
        End If
    End Sub
    ''' <summary>
    ''' Enlarges the entry lists by 2 with no upper limit and keeps the size in MainPage for later
    ''' builds; the day labels keep their size.
    ''' </summary>
    Private Sub ApplicationGroesser_Click(ByVal sender As Object, ByVal e As EventArgs)
        MainPage.Monthfontsize = MainPage.Monthfontsize + 2
        MainPage.Weekfontsize = MainPage.Monthfontsize

        Try
            For Each items As Object In ContentPanel.Children
                If TypeOf items Is System.Windows.Controls.StackPanel Then
                    Dim cellPanel As New System.Windows.Controls.StackPanel
                    cellPanel = items
                    For Each child As Object In cellPanel.Children
                        If TypeOf child Is System.Windows.Controls.ListBox Then
                            Dim cellList As New System.Windows.Controls.ListBox
                            cellList = child
                            cellList.FontSize = MainPage.Monthfontsize
                        End If
                    Next
                End If

            Next

        Catch

        End Try


    End Sub
    ''' <summary>
    ''' Shrinks the entry lists by 2 with a floor of 4 and updates the lists already shown, in the
    ''' same way as GestureListenerFlick.
    ''' </summary>
    Private Sub ApplicationKleiner_Click(ByVal sender As Object, ByVal e As EventArgs)
        MainPage.Monthfontsize = MainPage.Monthfontsize - 2
        If MainPage.Monthfontsize < 4 Then MainPage.Monthfontsize = 4
        MainPage.Weekfontsize = MainPage.Monthfontsize

        Try
            For Each items As Object In ContentPanel.Children
                If TypeOf items Is System.Windows.Controls.StackPanel Then
                    Dim cellPanel As New System.Windows.Controls.StackPanel
                    cellPanel = items
                    For Each child As Object In cellPanel.Children
                        If TypeOf child Is System.Windows.Controls.ListBox Then
                            Dim cellList As New System.Windows.Controls.ListBox
                            cellList = child
                            cellList.FontSize = MainPage.Monthfontsize
                        End If
                    Next
                End If

            Next

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Sets innav before opening the date page so that OnNavigatedTo rebuilds from MainPage.curDate
    ''' on return.
    ''' </summary>
    Private Sub TermindatumAendern_Click(ByVal sender As Object, ByVal e As EventArgs)
        innav = True
        Me.NavigationService.Navigate(New Uri("/DatePickerPage.xaml", UriKind.Relative))
    End Sub


End Class
